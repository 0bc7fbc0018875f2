' Holds the log plugins and the settings reader for the whole process, reached through the lazily
' created Instance. Each logging overload passes the message to every plugin in the array and does
' nothing while the array is Nothing. The sender overloads add "sender: " in front, and the
' one-argument form logs at Debug level. ReadSetting forwards to the settings reader, which
' callers such as Utils.InitConnector check for first. SOAP traffic text goes to an event instead
' of the log plugins.
Imports Logging

Public Class SupportPlugins
    Private fLogPlugins() As ILogPlugin
    Private fSettingsReaderPlugin As ISettingsReaderPlugin

    Private Shared fSupportPlugins As SupportPlugins

    ''' <summary>
    ''' Public, so instances other than Instance can exist; they share nothing with it.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Shared ReadOnly Property Instance() As SupportPlugins
        Get
            ' Created on first access, so plugins set on Instance stay for the rest of the
            ' process.
            If fSupportPlugins Is Nothing Then
                fSupportPlugins = New SupportPlugins()
            End If
            Return fSupportPlugins
        End Get
    End Property

    Public Property LogPlugins() As ILogPlugin()
        Get
            Return fLogPlugins
        End Get
        Set(ByVal value As ILogPlugin())
            fLogPlugins = value
        End Set
    End Property

    Public Property SettingsReaderPlugin() As ISettingsReaderPlugin
        Get
            Return fSettingsReaderPlugin
        End Get
        Set(ByVal value As ISettingsReaderPlugin)
            fSettingsReaderPlugin = value
        End Set
    End Property

    Public Event evLogSoapRequestRespons(ByVal message As String, ByVal severity As LogSeverity)

    Public Sub LogSoapRequestRespons(ByVal message As String, ByVal severity As LogSeverity)
        ' Only raises the event; nothing reaches the log plugins unless a handler forwards it.
        RaiseEvent evLogSoapRequestRespons(message, severity)
    End Sub

    Public Sub LogAndWarn(ByVal message As String, ByVal severity As LogSeverity)
        Log(message, severity)
        ' The message box blocks until the user closes it.
        MsgBox(message)
    End Sub

    Public Sub Log(ByVal message As String)
        Log(message, LogSeverity.Debug)
    End Sub

    Public Sub Log(ByVal message As String, ByVal severity As LogSeverity)
        ' Does nothing while no log plugins are set.
        If fLogPlugins Is Nothing Then Return
        For Each lp As ILogPlugin In fLogPlugins
            lp.Log(message, severity)
        Next
    End Sub

    Public Sub Log(ByVal message As String, ByVal severity As LogSeverity, ByRef FileName As String)
        If fLogPlugins IsNot Nothing Then
            For Each lp As ILogPlugin In fLogPlugins
                ' Nothing entries in the array are skipped in this overload.
                If lp IsNot Nothing Then
                    ' FileName is passed by reference through to each plugin in turn, so a change
                    ' made by one plugin is what the next plugin and the caller see.
                    lp.Log(message, severity, FileName)
                End If
            Next
        End If
    End Sub

    Public Sub Log(ByVal message As String, ByVal severity As LogSeverity, ByRef FileName As String, ByRef Directory As String)
        If fLogPlugins IsNot Nothing Then
            For Each lp As ILogPlugin In fLogPlugins
                If lp IsNot Nothing Then
                    lp.Log(message, severity, FileName, Directory)
                End If
            Next
        End If
    End Sub

    Public Sub Log(ByVal message As String, ByVal severity As LogSeverity, ByVal SoapConnectorSettings As AthnenaSoapConnectorSettings, ByRef FileName As String, ByRef Directory As String)
        If fLogPlugins IsNot Nothing Then
            For Each lp As ILogPlugin In fLogPlugins
                If lp IsNot Nothing Then
                    lp.Log(message, severity, SoapConnectorSettings, FileName, Directory)
                End If
            Next
        End If
    End Sub

    Public Sub LogError(ByVal ex As Exception, ByVal sender As String)
        ' An error becomes two Error entries: "sender: message", then the stack trace.
        Log(sender & ": " & ex.Message, LogSeverity.Error)
        Log(ex.StackTrace, LogSeverity.Error)
    End Sub

    Public Sub Log(ByVal message As String, ByVal sender As String)
        ' With no severity given, this logs at Debug level through the one-argument overload.
        Log(sender & ": " & message)
    End Sub

    Public Sub Log(ByVal message As String, ByVal sender As String, ByVal severity As LogSeverity)
        Log(sender & ": " & message, severity)
    End Sub

    Public Function ReadSetting(ByVal Setting As String) As String
        ' Throws if no settings reader has been set; Utils.InitConnector checks
        ' SettingsReaderPlugin before calling this.
        Return fSettingsReaderPlugin.GetSetting(Setting)
    End Function

End Class
