Imports System.Xml

Public Class frmSettingValue

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private setting As XmlElement
    Private Instance As String
    Public Function Execute(ByVal Instance As String, ByVal value As String, ByVal setting As XmlElement) As String
        Me.txtValue.Text = value
        Me.setting = setting
        Me.Instance = Instance
        If Me.ShowDialog = DialogResult.OK Then
            Return Me.txtValue.Text
        End If
        Return Nothing
    End Function
    Public Shared Function BuildSetting(ByVal Instance As String, ByVal setting As XmlElement, ByVal value As String) As String
        Dim builder As String = setting.GetAttribute("builder")
        If builder Is Nothing OrElse builder = "" Then Return Nothing
        ' The builder name is looked up in the FenvoNor namespace of this assembly; an unknown name
        ' returns Nothing.
        Dim typ As Type = Type.GetType("FenvoNor." & builder)
        If typ Is Nothing Then Return Nothing
        ' The type needs a public parameterless constructor and must implement ISettingBuilder.
        Dim ci As System.Reflection.ConstructorInfo = typ.GetConstructor(New Type() {})
        Dim settingBuilder As ISettingBuilder = CType(ci.Invoke(New Object() {}), ISettingBuilder)
        Return settingBuilder.Execute(Instance, setting, value, setting.GetAttribute("builderparam"))
    End Function

    Private Sub btnBuildSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuildSetting.Click
        Dim newvalue As String = BuildSetting(Instance, setting, Me.txtValue.Text)
        ' VB compares Nothing equal to an empty string, so an empty result also keeps the current
        ' text.
        If newvalue <> Nothing Then
            Me.txtValue.Text = newvalue
        End If
    End Sub
End Class
