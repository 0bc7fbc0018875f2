Public Module Logging

  ''' <summary>
  ''' Values follow declaration order, SOAP = 0 up to Fatal = 5, so inserting a member shifts the
  ''' number of every later one.
  ''' </summary>
  Public Enum LogSeverity
    [SOAP]      'některá plugin by mohl logovat soapové dotazy
    [Debug]     'pro podrobné ladění aplikace
    [Info]      'pro běžné hlášení
    Warning     'pro upozornění - uživatelem řešitelné problémy
    [Error]     'pro chyby - programově kontrolovatelné problémy
    Fatal       'pro závažné chyby - programově nekontrolovatelné problémy
  End Enum

  Public Function Log_severity_ToString(ByVal vstup As LogSeverity) As String
    Select Case vstup
      Case LogSeverity.SOAP : Return "[SOAP]"
      Case LogSeverity.Debug : Return "[DEBUG]"
      Case LogSeverity.Info : Return "[INFO]"
      Case LogSeverity.Warning : Return "[WARNING]"
      Case LogSeverity.Error : Return "[ERROR]"
      Case LogSeverity.Fatal : Return "[FATAL ERROR]"
      ' Any number outside the enum, for example CType(9, LogSeverity), gives an empty tag instead
      ' of an exception.
      Case Else : Return ""
    End Select
  End Function

  Public Class AthnenaSoapConnectorSettings
    Public SoapUrl As String
    Public IsAuthenticationNT As Boolean
    Public UserName As String
    Public UserPassword As String
    Public UserPoziceID As Integer       'V této proměnné se uchovává ID pracovní pozice, se kterou je aktuálně přihlášen
  End Class

End Module
