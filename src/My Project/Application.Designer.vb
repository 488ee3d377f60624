'------------------------------------------------------------------------------
' My.Application: starts the program with Form1 as its main form (ModBusTCPIndependent when
' started with that argument) and saves My.Settings when the program exits.
'------------------------------------------------------------------------------

Option Strict Off
Option Explicit On

Namespace My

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
            If Me.CommandLineArgs.Contains("ModBusTCPIndependent") Then
                Me.MainForm = Global.RFIDServer2017.ModBusTCPIndependent
            Else
                Me.MainForm = Global.RFIDServer2017.Form1
            End If
        End Sub
    End Class
End Namespace
