Imports System
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace BaseUtils

''' <summary>
''' Blocks pasting into the inner EDIT child window of each registered control by subclassing that
''' window.
''' </summary>
Public Class PasteKiller

    ' Funkce API pro dohledani potrebnych okenek
    <DllImport("user32.dll", SetLastError:=True)> _
    Private Shared Function FindWindowEx( _
        ByVal hwndParent As System.IntPtr, _
        ByVal hwndChildAfter As System.IntPtr, _
        ByVal lpszClass As String, _
        ByVal lpszWindow As String) As System.IntPtr
    End Function


    ' Potrebne tridy, do kterych vkladu zarazky
    Private Class DisallowPaste
        Inherits NativeWindow
        ''' <summary>
        ''' 0x302 is WM_PASTE. It is dropped without calling the base, so keyboard and context-menu
        ''' paste do nothing; every other message passes through.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' Vim, ze chci vkladat text
            If m.Msg <> &H302 Then
                MyBase.WndProc(m)
            End If
        End Sub
    End Class


    Private dpDict As Generic.Dictionary(Of Control, DisallowPaste)


    Public Sub ForbidPasting(ByVal control As Control)
        ' A control can be registered once only; Dictionary.Add throws for a duplicate.
        If dpDict Is Nothing Then dpDict = New Generic.Dictionary(Of Control, DisallowPaste)

        ' Vytvarim si nove zarazky
        dpDict.Add(control, New DisallowPaste)
        ' Registrace udalosti
        AddHandler control.HandleCreated, AddressOf OnMyHandleCreated
        ' Uvolneni uchopeni okenka
        ' Chybi mi udalost, nastala kdyz okenkem vraze Alt-F4
        AddHandler control.HandleDestroyed, AddressOf OnMyHandleDestroyed
        If control.IsHandleCreated Then OnMyHandleCreated(control, EventArgs.Empty)
    End Sub

    Private Sub OnMyHandleCreated(ByVal sender As Object, ByVal e As EventArgs)
        ' Hledam okenko, ktere umoznuje vkladani a to tehdy kdyz
        ' na konkretnim okne neni dostupny popap po pravem tlacitku
        ' Prave vkladam jenom textem
        Dim hwnd As IntPtr = FindWindowEx( _
           DirectCast(sender, Control).Handle, IntPtr.Zero, "EDIT", Nothing)
        ' Nalezeno
        dpDict.Item(DirectCast(sender, Control)).AssignHandle(hwnd)
    End Sub

    Private Sub OnMyHandleDestroyed(ByVal sender As Object, ByVal e As EventArgs)
        ' Uvolnuji okenko
        dpDict.Item(DirectCast(sender, Control)).ReleaseHandle()
    End Sub

End Class
End Namespace
