Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www

    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    End Class

End Namespace
