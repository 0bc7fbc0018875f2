' Log viewer form. On first show it loads the current log into a rich text box, and its menu opens
' other files, reopens the current log, saves the shown text or closes the form. ExecOpenFile
' loads a file and then sets OpenFile, which updates the status label and the reopen item. Every
' handler reports exceptions through ZobrazChybu.
Imports System.IO

Public Class frmViewLog

  Private fLogFilePath As String              'plná cesta k aktuálnímu logu
  Private fOpenFile As String                 'plná cesta k souboru, který je právě otevřen
  Public Sub New(LogFilePath As String)

    ' This call is required by the designer.

    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    
    fLogFilePath = LogFilePath


  End Sub

  ''' <summary>
  ''' The setter shows files in the same folder as the current log by name only in the status label,
  ''' and other files by their full path. For example, a copy saved to Documents shows its whole
  ''' path.
  ''' </summary>
  Private Property OpenFile() As String
    Get
      Return fOpenFile
    End Get
    Set(value As String)
      Try

        'Zkrácená cesta pokud se jedná o aktuální log
        If Path.GetDirectoryName(value) = Path.GetDirectoryName(fLogFilePath) Then
          ToolStripStatusLabelFile.Text = System.IO.Path.GetFileName(value)
        Else
          ToolStripStatusLabelFile.Text = value
        End If

        fOpenFile = value

        ' The paths are compared as plain strings, so the reopen item is disabled only for the
        ' exact path passed to the constructor.
        If fOpenFile = fLogFilePath Then
          OtevřítAktuálníToolStripMenuItem.Enabled = False
        Else
          OtevřítAktuálníToolStripMenuItem.Enabled = True
        End If

      Catch ex As Exception
        ZobrazChybu(ex)
      End Try

    End Set
  End Property

  Private Sub frmViewLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

  End Sub
  Private Sub OtevřítToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OtevřítToolStripMenuItem.Click
    Try
      ' The open dialog starts in the current log's folder, so files picked there keep the short
      ' name in the status label.
      OpenFileDialogLog.InitialDirectory = Path.GetDirectoryName(fLogFilePath)
      If OpenFileDialogLog.ShowDialog() = Windows.Forms.DialogResult.OK Then
        ExecOpenFile(OpenFileDialogLog.FileName)
      End If
    Catch ex As Exception
      ZobrazChybu(ex)
    End Try
  End Sub

  Private Sub UložitJakoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UložitJakoToolStripMenuItem.Click
    Try
      SaveFileDialogLog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
      SaveFileDialogLog.FileName = Path.GetFileName(fOpenFile)
      If SaveFileDialogLog.ShowDialog() = Windows.Forms.DialogResult.OK Then
        ' Only the file on screen and the current log are protected; OverwritePrompt is False, so
        ' any other existing file is replaced without asking.
        If SaveFileDialogLog.FileName <> fOpenFile AndAlso SaveFileDialogLog.FileName <> fLogFilePath Then
          ' Written as UTF-8, as the log file is; SaveFile's PlainText writes ASCII under Mono.
          File.WriteAllText(SaveFileDialogLog.FileName, rtbFile.Text)
          ' The saved copy becomes the open file, which enables the reopen item again.
          OpenFile = SaveFileDialogLog.FileName
        Else
          MsgBox("Není dovoleno přepsat původní log, zvolte jinou cestu nebo jiné jmého souboru.", MsgBoxStyle.Exclamation, "Upozornění")
        End If
      End If
    Catch ex As Exception
      ZobrazChybu(ex)
    End Try
  End Sub

  Private Sub ZavřítToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZavřítToolStripMenuItem.Click
    Me.Close()
  End Sub
  Private Sub OtevřítAktuálníToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OtevřítAktuálníToolStripMenuItem.Click
    Try
      ExecOpenFile(fLogFilePath)
    Catch ex As Exception
      ZobrazChybu(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Loading happens in Shown rather than Load, so the form is already visible while a large log is
  ''' read.
  ''' </summary>
  Private Sub frmViewLog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Try
      ExecOpenFile(fLogFilePath)
    Catch ex As Exception
      ZobrazChybu(ex)
    End Try
  End Sub

  Private Sub ExecOpenFile(file As String)
    Try
      ToolStripStatusLabelFile.Text = "Vyčkejte, načítá se soubor logu .... "
      rtbFile.Cursor = Cursors.WaitCursor
      ' Update forces a repaint so the wait message and the cursor appear before the blocking
      ' LoadFile call.
      Me.Update()

      rtbFile.LoadFile(file, RichTextBoxStreamType.PlainText)

      rtbFile.Cursor = Cursors.Default
      ' OpenFile is set only after a successful load. On failure the status label keeps the wait
      ' text and the previous path stays recorded.
      OpenFile = file
      Me.Update()

    Catch ex As Exception
      rtbFile.Cursor = Cursors.Default
      ZobrazChybu(ex)
    End Try
  End Sub
  Private Sub ZobrazChybu(ex As Exception)
    Windows.Forms.MessageBox.Show(String.Format("Při zobrazení logu nastala chyba: {0} {1}", ex.Message, ex.StackTrace))
  End Sub

  Private Sub frmViewLog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

  End Sub

End Class
