Namespace Controls

    ''' <summary>
    ''' Raised once a paste is over, with every cell a value was offered to (accepted or not).
    ''' </summary>
    Public Class CellsPastedEventArgs
        Inherits EventArgs

        Public ReadOnly Property CellsAttempted As List(Of DataGridViewCell)

        Public Sub New(cellsAttempted As List(Of DataGridViewCell))
            Me.CellsAttempted = cellsAttempted
        End Sub
    End Class

End Namespace
