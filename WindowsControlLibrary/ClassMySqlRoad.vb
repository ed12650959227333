Option Explicit On
''' <summary>
''' 道路类
''' </summary>
''' <remarks></remarks>
Public Class ClassMySqlRoad

    ''' <summary>
    ''' Each property only reads and writes its backing field, with no validation or change
    ''' notification.
    ''' </summary>
    Private idValue As Integer
    Public Property id() As Integer
        Get
            Return Me.idValue
        End Get
        Set(ByVal value As Integer)
            Me.idValue = value
        End Set
    End Property

    Private nameValue As String
    Public Property name() As String
        Get
            Return Me.nameValue
        End Get
        Set(ByVal value As String)
            Me.nameValue = value
        End Set
    End Property

    ''' <summary>
    ''' The geometry uses the SqlGeography type from Microsoft.SqlServer.Types and stays Nothing
    ''' until it is assigned.
    ''' </summary>
    Private geomValue As Microsoft.SqlServer.Types.SqlGeography
    Public Property geom() As Microsoft.SqlServer.Types.SqlGeography
        Get
            Return Me.geomValue
        End Get
        Set(ByVal value As Microsoft.SqlServer.Types.SqlGeography)
            Me.geomValue = value
        End Set
    End Property
End Class
