Option Strict On
Option Explicit On


Namespace My
    
    ' The compiler supplies MyApplication and its Main for MyType WindowsForms; this part names
    ' the main form and turns on the save at exit that MySettings.AutoSaveSettings waits for.
    Partial Friend Class MyApplication
        
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.SaveMySettingsOnExit = True
        End Sub
        
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AutoPrintConfig.Form1
        End Sub
    End Class
End Namespace
