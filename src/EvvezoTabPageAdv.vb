''' <summary>
''' A page of an EvvezoTabControlAdv. Its Image is shown on the tab.
''' </summary>
Public Class EvvezoTabPageAdv
    Inherits Syncfusion.Windows.Forms.Tools.TabPageAdv

End Class
