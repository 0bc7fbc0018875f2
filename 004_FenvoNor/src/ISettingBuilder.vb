' Contract for builders that BuildSetting instantiates by name from a setting's builder attribute.
Imports System.Xml

Public Interface ISettingBuilder
    ''' <summary>
    ''' Returning Nothing or an empty string leaves the edited value unchanged.
    ''' </summary>
    Function Execute(ByVal Instance As String, ByVal setting As XmlElement, ByVal value As String, ByVal builderparam As String) As String
End Interface
