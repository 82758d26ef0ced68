Option Strict On

''' <summary>
''' Layout helpers used by the InitializeComponent of the large edit forms (EditWellForm,
''' EditNodeForm, MACTableForm). Controls are given as (control, text) pairs; a text of Nothing
''' leaves the control's text as it is.
''' </summary>
Friend NotInheritable Class DesignerLayout

    ''' <summary>Places the controls side by side in one row under what the container already holds.</summary>
    Friend Shared Sub Row(p As Control, ParamArray a() As Object)
        Dim y As Integer = NextY(p), x As Integer = 8
        For i As Integer = 0 To a.Length - 2 Step 2
            Dim c As Control = DirectCast(a(i), Control)
            If a(i + 1) IsNot Nothing Then c.Text = CStr(a(i + 1))
            If TypeOf c Is Label Then
                Dim w As Integer = TextWidth(c) + 4
                c.Size = New Size(If(i = 0 AndAlso a.Length > 2, Math.Max(190, w), w), 20)
                c.AutoSize = (c.Width = w)
                c.Top = y + 3
            ElseIf TypeOf c Is ButtonBase OrElse TypeOf c Is CheckBox OrElse TypeOf c Is RadioButton Then
                c.Size = New Size(TextWidth(c) + If(TypeOf c Is Button, 20, 26), 23)
                c.Top = y
            Else
                If TypeOf c Is TextBox AndAlso c.Width = 100 Then c.Width = 80
                If TypeOf c Is ComboBox AndAlso c.Width = 121 Then c.Width = 170
                If TypeOf c Is DateTimePicker AndAlso c.Width = 200 Then c.Width = 110
                c.Top = y
            End If
            c.Left = x
            p.Controls.Add(c)
            x += c.Width + 4
        Next
        Fit(p)
    End Sub

    ''' <summary>Stacks the boxes down the container, starting a new column when one grows too tall.</summary>
    Friend Shared Sub Stack(p As Control, ParamArray a() As Object)
        Place(p, NextY(p), 6, a, 560)
    End Sub

    ''' <summary>Stacks the boxes in a new column right of what the container already holds.</summary>
    Friend Shared Sub Col(p As Control, ParamArray a() As Object)
        Dim x As Integer = 6
        For Each c As Control In p.Controls
            If c.Dock = DockStyle.None Then x = Math.Max(x, c.Right + 6)
        Next
        Place(p, 6, x, a, Integer.MaxValue)
    End Sub

    Private Shared Sub Place(p As Control, y0 As Integer, x As Integer, a() As Object, maxY As Integer)
        Dim y As Integer = y0, w As Integer = 0
        For i As Integer = 0 To a.Length - 2 Step 2
            Dim c As Control = DirectCast(a(i), Control)
            If a(i + 1) IsNot Nothing Then c.Text = CStr(a(i + 1))
            If y > y0 AndAlso y + c.Height > maxY Then x += w + 6 : y = y0 : w = 0
            c.Location = New Point(x, y)
            p.Controls.Add(c)
            y += c.Height + 6 : w = Math.Max(w, c.Width)
        Next
        Fit(p)
    End Sub

    ''' <summary>Adds the controls docked as given; the first one added lies on top.</summary>
    Friend Shared Sub DockIn(p As Control, d As DockStyle, ParamArray cs() As Control)
        For Each c As Control In cs
            c.Dock = d
            p.Controls.Add(c)
        Next
    End Sub

    ''' <summary>Width of the control's text in its font or in the OS font the forms switch to, whichever is wider.</summary>
    Private Shared Function TextWidth(c As Control) As Integer
        Using f As New Font(FormTools.OSFont.FontFamily, c.Font.Size, c.Font.Style)
            Return Math.Max(TextRenderer.MeasureText(c.Text, c.Font).Width, TextRenderer.MeasureText(c.Text, f).Width)
        End Using
    End Function

    Private Shared Function NextY(p As Control) As Integer
        Dim y As Integer = If(TypeOf p Is GroupBox, 18, 6)
        For Each c As Control In p.Controls
            If c.Dock = DockStyle.None Then y = Math.Max(y, c.Bottom + 3)
        Next
        Return y
    End Function

    ''' <summary>Grows a group box or plain panel to hold its children.</summary>
    Friend Shared Sub Fit(p As Control)
        If Not (TypeOf p Is GroupBox OrElse p.GetType() Is GetType(Panel)) Then Exit Sub
        Dim w As Integer = 0, h As Integer = 0
        For Each c As Control In p.Controls
            If c.Dock <> DockStyle.None Then Exit Sub
            w = Math.Max(w, c.Right) : h = Math.Max(h, c.Bottom)
        Next
        p.Size = New Size(w + 8, h + 8)
    End Sub

    ''' <summary>Names every control, tool strip item and grid column a WithEvents field of the form holds.</summary>
    Friend Shared Sub NameAll(owner As Object)
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly
        For Each f In owner.GetType().GetFields(flags)
            Dim a = DirectCast(Attribute.GetCustomAttribute(f, GetType(Runtime.CompilerServices.AccessedThroughPropertyAttribute)), Runtime.CompilerServices.AccessedThroughPropertyAttribute)
            If a Is Nothing Then Continue For
            Dim v = f.GetValue(owner)
            If TypeOf v Is Control Then DirectCast(v, Control).Name = a.PropertyName
            If TypeOf v Is ToolStripItem Then DirectCast(v, ToolStripItem).Name = a.PropertyName
            If TypeOf v Is DataGridViewColumn Then DirectCast(v, DataGridViewColumn).Name = a.PropertyName
        Next
    End Sub

End Class
