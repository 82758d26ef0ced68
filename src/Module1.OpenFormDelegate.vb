' Private delegate taking an owner window and returning a DialogResult, plus a field of that
' delegate type.
Partial Module Module1
    Private Delegate Function OpenForm(xForm As System.Windows.Forms.IWin32Window) As DialogResult
    Private xOpenForm As OpenForm
End Module
