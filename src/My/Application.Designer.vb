Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's start: the compiler completes this class and its Main, and frmMDI is the main
    ''' form, whose Load asks for the key and opens the statement view.
    ''' </summary>
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TapahtumatNetistaTaldaniaKirjanpitoon.frmMDI
        End Sub
    End Class
End Namespace
