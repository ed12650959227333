' Public read-write properties holding a result's version, type, server, status, count, time and
' InfoList array.
Imports System.Xml.Serialization


Namespace Mapabc
    Public Class MapAbcAddrResult


        Property version As String

        Property type As String

        Property server As String

        Property list As InfoList()

        Property count As Integer

        Property time As Double

        Property status As String

    End Class
End Namespace
