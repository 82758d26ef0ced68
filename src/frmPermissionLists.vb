' Edits the active model's read and write permission rules and the users who hold each right. On
' load, the radio buttons and the read and write lists are filled from the model. Every distinct
' user in UserWindowsIDs that is in neither collection goes to the no-permission list. Eight move
' buttons shift users between lists, with the read list between the other two, so a user moves
' between the write list and the no-permission list only through the read list. OK writes the
' rules and both lists back and marks the model unsaved, while Cancel just closes. Checking any
' option reruns adjustEnabledControls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmPermissionLists
    Inherits EditNonEntityInModelForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Call FormTools.ApplyOSFontFiltered(Me, New Control() {addButton, addAllButton, removeButton, removeAllButton, addButton2, addAllButton2, removeButton2, removeAllButton2})
    End Sub
	
	
	Private Sub okButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okButton.Click
		Try
			' The flag is set before any other work so it is already in place when Close runs.
			Me.IsClosingFromOkOrCancelButton = True
			Dim index As Short
			Dim nUsers As Short
			Dim currentModel As Model
			Call Utilities.SetMicePointers(Cursors.WaitCursor)
			currentModel = FutureApp.ActiveModel
			
			' Public is the fallback whenever neither Private nor List is checked; the read rule
			' below uses the same mapping, which Load reverses.
			If writePrivateOption.Checked = True Then
				currentModel.SetWritePermissionRule(DatabaseItem.RunPermissionRules.ftPrivate)
			ElseIf writeListOption.Checked = True Then 
				currentModel.SetWritePermissionRule(DatabaseItem.RunPermissionRules.ftList)
			Else
				currentModel.SetWritePermissionRule(DatabaseItem.RunPermissionRules.ftPublic)
			End If
			
			If readPrivateOption.Checked = True Then
				currentModel.SetReadPermissionRule(DatabaseItem.RunPermissionRules.ftPrivate)
			ElseIf readListOption.Checked = True Then 
				currentModel.SetReadPermissionRule(DatabaseItem.RunPermissionRules.ftList)
			Else
				currentModel.SetReadPermissionRule(DatabaseItem.RunPermissionRules.ftPublic)
			End If
			
			' Both collections are rebuilt from the list boxes, so the lists replace the model's
			' membership entirely. Users left in noPermList are written nowhere, which leaves them
			' absent from both collections.
			currentModel.UsersWithReadPermission.Clear()
			currentModel.UsersWithWritePermission.Clear()
			
			nUsers = readList.Items.Count
			' The counter is 1-based and reads item index - 1, so three items are read at 0, 1 and
			' 2. An empty list skips the loop and leaves the collection empty.
			index = 1
			While index <= nUsers
				currentModel.UsersWithReadPermission.Add(readList.Items.Item(index - 1))
				index = index + 1
			End While
			
			nUsers = writeList.Items.Count
			index = 1
			While index <= nUsers
				currentModel.UsersWithWritePermission.Add(writeList.Items.Item(index - 1))
				index = index + 1
			End While
			
			' The model is only marked changed here; nothing in this form saves it. The wait
			' cursor is restored after Close.
			currentModel.ChangesMadeButNotSaved = True
			Me.Close()
			Call Utilities.SetMicePointers(Cursors.Default)
		Catch ex As System.Exception
			Call Utilities.ErrorsFromGUI(True, ex, "", Nothing)
		End Try
	End Sub

	
	Private Sub removeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeButton.Click
		
		Dim item As Short
		On Error GoTo L0
		
		' Walks from last to first so RemoveAt never shifts an item not yet visited. With three
		' items and indices 0 and 2 selected, 2 is removed first and 0 is still at 0; a forward
		' walk would skip or misread items.
		For item = readList.Items.Count To 1 Step - 1
			If readList.GetSelected(item - 1) = True Then
				' Added to the target before RemoveAt, while the source index still refers to this
				' item.
				writeList.Items.Add(readList.Items.Item(item - 1))
				readList.Items.RemoveAt(item - 1)
			End If
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub

	
	Private Sub removeAllButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeAllButton.Click
		
		Dim item As Short
		On Error GoTo L0
		
		' Moves every item regardless of selection. Because items are taken last first, [A, B, C]
		' is added to writeList as C, B, A.
		For item = readList.Items.Count To 1 Step - 1
			writeList.Items.Add(readList.Items.Item(item - 1))
			readList.Items.RemoveAt(item - 1)
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
	End Sub

	
	Private Sub addButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addButton.Click
		
		Dim item As Short
		On Error GoTo L0
		
		' The reverse of removeButton: selected write-list users move back to the read list.
		For item = writeList.Items.Count To 1 Step - 1
			If writeList.GetSelected(item - 1) = True Then
				readList.Items.Add(writeList.Items.Item(item - 1))
				writeList.Items.RemoveAt(item - 1)
			End If
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub
	
	Private Sub addAllButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addAllButton.Click
		
		Dim item As Short
		On Error GoTo L0
		
		For item = writeList.Items.Count To 1 Step - 1
			readList.Items.Add(writeList.Items.Item(item - 1))
			writeList.Items.RemoveAt(item - 1)
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub

	
	Private Sub removeButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeButton2.Click
		
		Dim item As Short
		On Error GoTo L0
		
		' Selected users with no permission move into the read list, never straight to the write
		' list.
		For item = noPermList.Items.Count To 1 Step - 1
			If noPermList.GetSelected(item - 1) = True Then
				readList.Items.Add(noPermList.Items.Item(item - 1))
				noPermList.Items.RemoveAt(item - 1)
			End If
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub

	
	Private Sub removeAllButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles removeAllButton2.Click
		
		Dim item As Short
		On Error GoTo L0
		
		For item = noPermList.Items.Count To 1 Step - 1
			readList.Items.Add(noPermList.Items.Item(item - 1))
			noPermList.Items.RemoveAt(item - 1)
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub

	
	Private Sub addButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addButton2.Click
		
		Dim item As Short
		On Error GoTo L0
		
		' Selected read-list users move down to the no-permission list.
		For item = readList.Items.Count To 1 Step - 1
			If readList.GetSelected(item - 1) = True Then
				noPermList.Items.Add(readList.Items.Item(item - 1))
				readList.Items.RemoveAt(item - 1)
			End If
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub
	
	Private Sub addAllButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles addAllButton2.Click
		
		Dim item As Short
		On Error GoTo L0
		
		For item = readList.Items.Count To 1 Step - 1
			noPermList.Items.Add(readList.Items.Item(item - 1))
			readList.Items.RemoveAt(item - 1)
		Next item
		
		Exit Sub

L0: 
		Call Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
		
	End Sub
	
	Private Sub cancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cancelButton_Renamed.Click
		Try
			Me.IsClosingFromOkOrCancelButton = True
			Me.Close()
		Catch ex As System.Exception
			Call Utilities.ErrorsFromGUI(True, ex, "", Nothing)
		End Try
	End Sub
	
	Private Sub frmPermissionLists_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			' With no active model the form reports it and closes before touching any control.
			Dim thisModel As Run = FutureApp.ActiveModel
			
			If thisModel Is Nothing Then
				EvvezoTaskDialog.EvvezoMessageBox.Show("No Active Model Selected")
				Me.Close()
				Exit Sub
			End If
			
			Dim user As Object
			Dim places As FutureRecordSet
			Dim onList As Boolean
			
			' Any rule value other than List or Private is shown as Public. Setting Checked here
			' fires the CheckedChanged handlers.
			Select Case thisModel.WritePermissionRule
				Case DatabaseItem.RunPermissionRules.ftList
					writeListOption.Checked = True
				Case DatabaseItem.RunPermissionRules.ftPrivate
					writePrivateOption.Checked = True
				Case Else
					writePublicOption.Checked = True
			End Select
			
			Select Case thisModel.ReadPermissionRule
				Case DatabaseItem.RunPermissionRules.ftList
					readListOption.Checked = True
				Case DatabaseItem.RunPermissionRules.ftPrivate
					readPrivateOption.Checked = True
				Case Else
					readPublicOption.Checked = True
			End Select
			
			' Users are listed in the model's collection order, and a user in both collections
			' appears in both lists.
			For	Each user In thisModel.UsersWithReadPermission
				readList.Items.Add(user)
			Next user
			
			For	Each user In thisModel.UsersWithWritePermission
				writeList.Items.Add(user)
			Next user
			
			' DISTINCT and ORDER BY give noPermList one alphabetical entry per user.
			places = thisModel.Database.OpenReadOnlyRecordSet("SELECT DISTINCT FutureUser FROM UserWindowsIDs ORDER BY FutureUser")
			
			Do Until places.EOF = True
				onList = False
				' Each row is compared with = against both collections, which are late-bound
				' Object comparisons, and the write collection is only scanned if the read one has
				' no match.
				For	Each user In thisModel.UsersWithReadPermission
					If user = places.Fields("FutureUser").Value Then
						onList = True
						Exit For
					End If
				Next user
				If onList = False Then
					For	Each user In thisModel.UsersWithWritePermission
						If user = places.Fields("FutureUser").Value Then
							onList = True
							Exit For
						End If
					Next user
				End If
				If onList = False Then
					noPermList.Items.Add(places.Fields("FutureUser").Value)
				End If
				' Without MoveNext, EOF never becomes true and the loop never ends.
				places.MoveNext()
			Loop 
			places.Close()
			
			' Runs once more after both option groups are set, so the final enabled state reflects
			' both rules.
			adjustEnabledControls()
		Catch ex As System.Exception
			Call Utilities.ErrorsFromGUI(True, ex, "", Nothing)
		End Try
	End Sub
	
	Private Sub adjustEnabledControls()
		
		' A public write rule forces a public read rule and locks the read options. Checking
		' readPublicOption re-enters this method through its handler, and that second pass sets
		' the same values, so it ends there.
		If writePublicOption.Checked = True Then
			
			readPublicOption.Checked = True
			readPublicOption.Enabled = False
			readListOption.Enabled = False
			readPrivateOption.Enabled = False
			
		Else
			
			' The read options are re-enabled without changing which one is checked.
			readPublicOption.Enabled = True
			readListOption.Enabled = True
			readPrivateOption.Enabled = True
			
		End If
		
		If writeListOption.Checked = True Then
			
			writeListLabel.Enabled = True
			
		Else
			
			writeListLabel.Enabled = False
			
		End If
		
		If readListOption.Checked = True Then
			
			readListLabel.Enabled = True
			
		Else
			
			readListLabel.Enabled = False
			
		End If
		
		' The no-permission label is relevant only when at least one rule uses a list.
		If (readListOption.Checked = True Or writeListOption.Checked = True) Then
			
			noPermLabel.Enabled = True
			
		Else
			
			noPermLabel.Enabled = False
			
		End If
	End Sub
	
	Private Sub writePublicOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles writePublicOption.CheckedChanged
		' Checked is read late-bound from an Object, which needs Option Strict Off. Unchecking the
		' previous option also raises CheckedChanged, so acting only on the newly checked one runs
		' adjustEnabledControls once per change.
		If eventSender.Checked Then
			adjustEnabledControls()
		End If
	End Sub
	
	Private Sub writeListOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles writeListOption.CheckedChanged
		If eventSender.Checked Then
			adjustEnabledControls()
		End If
	End Sub
	
	Private Sub writePrivateOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles writePrivateOption.CheckedChanged
		If eventSender.Checked Then
			adjustEnabledControls()
		End If
	End Sub
	
	Private Sub readPublicOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readPublicOption.CheckedChanged
		If eventSender.Checked Then
			adjustEnabledControls()
		End If
	End Sub
	
	Private Sub readListOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readListOption.CheckedChanged
		If eventSender.Checked Then
			adjustEnabledControls()
		End If
	End Sub
	
	Private Sub readPrivateOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles readPrivateOption.CheckedChanged
		If eventSender.Checked Then
			adjustEnabledControls()
		End If
	End Sub
End Class
