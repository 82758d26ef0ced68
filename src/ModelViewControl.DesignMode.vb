Partial Public Class ModelViewControl

    ''' <summary>
    ''' True when a control this one lies in is sited in a designer (.NET Framework's Control has no
    ''' IsAncestorSiteInDesignMode of its own).
    ''' </summary>
    Private ReadOnly Property IsAncestorSiteInDesignMode As Boolean
        Get
            Dim Ancestor As Control = Me.Parent
            Do While Ancestor IsNot Nothing
                If Ancestor.Site IsNot Nothing AndAlso Ancestor.Site.DesignMode Then Return True
                Ancestor = Ancestor.Parent
            Loop
            Return False
        End Get
    End Property

End Class
