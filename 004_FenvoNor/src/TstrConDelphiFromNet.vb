''' <summary>
''' Reads another setting of the same instance, decrypting it when it is flagged as encrypted, and
''' converts that .NET-style connection string to ado style.
''' </summary>
Public Class TstrConDelphiFromNet
    Implements ISettingBuilder

    Public Function Execute(ByVal Instance As String, ByVal setting As System.Xml.XmlElement, ByVal value As String, ByVal fromsetting As String) As String Implements ISettingBuilder.Execute
        Dim s As New AthenaSettings
        Dim val As String = s.ReadSetting(Instance, fromsetting, frmMain.IsSettingEncrypted(fromsetting))
        Return frmConnectionStringBuilder.ConvertConStr(val, ".net", "ado")
    End Function
End Class
