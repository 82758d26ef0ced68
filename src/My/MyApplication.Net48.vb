Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The DPI modes the start can ask for (.NET 5+ names). net48's Windows Forms has no such setting:
    ''' a program without a dpiAware manifest entry runs DPI-unaware, which is the mode this program asks for.
    ''' </summary>
    Friend Enum HighDpiMode
        DpiUnaware
        SystemAware
        PerMonitor
        PerMonitorV2
        DpiUnawareGdiScaled
    End Enum

    ''' <summary>
    ''' What the ApplyApplicationDefaults handler may set before the main form is made.
    ''' </summary>
    Friend Class ApplyApplicationDefaultsEventArgs
        Inherits EventArgs

        Public Property Font As Font
        Public Property HighDpiMode As HighDpiMode
        Public Property MinimumSplashScreenDisplayTime As Integer

        Friend Sub New(minimumSplashScreenDisplayTime As Integer, highDpiMode As HighDpiMode)
            Me.MinimumSplashScreenDisplayTime = minimumSplashScreenDisplayTime
            Me.HighDpiMode = highDpiMode
        End Sub
    End Class

    ''' <summary>
    ''' net48 joining of the .NET 5+ start: WindowsFormsApplicationBase there has HighDpiMode and raises
    ''' ApplyApplicationDefaults; here MyApplication raises it itself from OnInitialize, and the font it
    ''' sets becomes the main form's font (the child controls take it from there).
    ''' </summary>
    Partial Class MyApplication

        Friend Event ApplyApplicationDefaults(sender As Object, e As ApplyApplicationDefaultsEventArgs)

        Friend Property HighDpiMode As HighDpiMode = HighDpiMode.DpiUnaware

        Private m_DefaultFont As Font

        Protected Overrides Function OnInitialize(commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Dim e As New ApplyApplicationDefaultsEventArgs(MinimumSplashScreenDisplayTime, HighDpiMode)
            RaiseEvent ApplyApplicationDefaults(Me, e)
            MinimumSplashScreenDisplayTime = e.MinimumSplashScreenDisplayTime
            HighDpiMode = e.HighDpiMode
            m_DefaultFont = e.Font
            Return MyBase.OnInitialize(commandLineArgs)
        End Function

        ''' <summary>
        ''' Gives the form the font set in ApplyApplicationDefaults, if any.
        ''' </summary>
        Private Sub ApplyDefaultFont(form As Form)
            If m_DefaultFont IsNot Nothing AndAlso form IsNot Nothing Then form.Font = m_DefaultFont
        End Sub

    End Class

End Namespace
