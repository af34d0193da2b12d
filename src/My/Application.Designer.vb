Option Strict On
Option Explicit On

Namespace My

    'Start des Programms: Form3_Main ist das Hauptformular.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PLX261.My.Forms.Form3_Main
        End Sub

        'Schließt sich Form3_Main in seinem Load (Start ohne Freischaltung), zeigt Mono das schon
        'entsorgte Formular danach noch an; das Programm endet dann wie unter Windows.
        Protected Overrides Sub OnRun()
            Try
                MyBase.OnRun()
            Catch ex As Global.System.ObjectDisposedException When Me.MainForm Is Nothing OrElse Me.MainForm.IsDisposed
            End Try
        End Sub
    End Class

End Namespace
