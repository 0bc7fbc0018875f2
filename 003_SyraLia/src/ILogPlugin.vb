' Contract for a log sink; SupportPlugins calls the matching overload on each registered plugin,
' and passes the file name and directory by reference, so an implementation may change them.
Imports Logging
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web.Services

Public Interface ILogPlugin
    Inherits ISupportPlugin

    Sub Log(ByVal Message As String, ByVal Level As LogSeverity)
    Sub Log(ByVal Message As String, ByVal Level As LogSeverity, ByRef FileName As String)
    Sub Log(ByVal Message As String, ByVal Level As LogSeverity, ByRef FileName As String, ByRef Directory As String)
    Sub Log(ByVal Message As String, ByVal Level As LogSeverity, ByVal SoapConnectorSettings As AthnenaSoapConnectorSettings, ByRef FileName As String, ByRef Directory As String)


End Interface
