''' <summary>
''' The tab control used for the main window's Databases/Models/Charts/Reports tabs and for each
''' model's view tabs. It adds nothing to TabControlAdv yet; it exists so FUTURE's forms can be
''' given FUTURE-wide tab behaviour in one place.
''' </summary>
Public Class EvvezoTabControlAdv
    Inherits Syncfusion.Windows.Forms.Tools.TabControlAdv

End Class
