''' <summary>
''' Chooses what the well decline table takes as input: decline rate or UR, given on plateau or at
''' prediction start. The caller reads the radio buttons after OK.
''' </summary>
Public Class TableEditWellDeclineOptionsForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
