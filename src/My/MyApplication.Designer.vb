Option Strict On
Option Explicit On

Imports FUTURE_BE
Imports FUTURE_BE.FNO

Namespace My
Partial Class MyApplication

    Private Sub MyApplication_ApplyApplicationDefaults(sender As Object, e As ApplyApplicationDefaultsEventArgs) Handles Me.ApplyApplicationDefaults

        e.Font = System.Drawing.SystemFonts.MessageBoxFont
        e.HighDpiMode = HighDpiMode.DpiUnawareGdiScaled
        e.MinimumSplashScreenDisplayTime = 4000

    End Sub


    Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

        LoadLicenses()                      ' Register Syncfusion, MindFusion licenses and load assemblies for Skins
        LoadSkinAssemblies()

    End Sub

    Private Shared Sub LoadLicenses()

        Syncfusion.Licensing.SyncfusionLicenseProvider.RegisterLicense("YOUR-SYNCFUSION-LICENSE-KEY")
        MindFusion.Licensing.LicenseManager.AddLicense("YOUR-MINDFUSION-LICENSE-KEY")

    End Sub
    Private Shared Sub LoadSkinAssemblies()

        Syncfusion.Windows.Forms.SkinManager.LoadAssembly(GetType(FUTUREThemeWinForms).Assembly)    'This is needed for themes(skins)
        Syncfusion.Windows.Forms.SkinManager.LoadAssembly(GetType(Syncfusion.WinForms.Themes.Office2019Theme).Assembly)    '"office2019colorful}" examples

    End Sub

    Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

        Try

            e.ExitApplication = False

            Dim EM As String = "FUTURES has encountered an error in external, third-party code. There is a risk that this causes further errors in your current FUTURES session. Please contact Evvezo - tel +44 20 7946 0000 or email support@futures-vendor.example. " & Environment.NewLine & Environment.NewLine
            EM = EM & e.Exception.Message
            Dim in0 As Exception = e.Exception.InnerException
            While Not in0 Is Nothing
                EM = EM & Environment.NewLine & Environment.NewLine & in0.Message
                in0 = in0.InnerException
            End While
            EM = EM & Environment.NewLine & Environment.NewLine
            EM = EM & "StackTrace: " & e.Exception.StackTrace

            EvvezoTaskDialog.EvvezoMsgBox(EM, MsgBoxStyle.Critical, "Evvezo FUTURES")

        Catch ex As Exception

            Utilities.ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

End Class
End Namespace
