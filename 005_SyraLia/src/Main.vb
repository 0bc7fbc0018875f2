''' <summary>
''' Start of SyraLia: the ribbon window rfMain is the main window (it shows the splash and loads the
''' plug-ins in its Load).
''' </summary>
Module Main

    ''' <summary>
    ''' Key of this host for the second loading stage (Utils.InitPlugins); the boot stage scans with an
    ''' empty key.
    ''' </summary>
    Public PluginKey As String = "SyraLia"

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New rfMain)
    End Sub

End Module
