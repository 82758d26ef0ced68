' Holds each entity's approval workflow: a status that moves Working, Submitted, Approved,
' Endorsed, plus the user and time of each stage. SetApprovalStatusWithChecks enforces user rights
' and one-step advances, stamps the stage and raises EntityChanged. The plain ApprovalStatus
' setter skips all of that. The date and name getters hide stages not yet reached, so anything
' written or copied through them is blank for those stages. Reading from a record set rebuilds the
' status from which name fields are filled, and a pair of SQL helpers declares and fills the same
' six columns.
Partial Public MustInherit Class EntityInModel

    Inherits Entity

    ''' <summary>
    ''' New entities start Working.
    ''' </summary>
    Private _approvalStatus As ApprovalStates = ApprovalStates.Working
    ''' <summary>
    ''' Raw stage values; the public getters below hide them for stages the status has not reached.
    ''' </summary>
    Private _submittedDate As DateTime
    Private _approvedDate As DateTime
    Private _endorsedDate As DateTime
    Private _submittedBy As String
    Private _approvedBy As String
    Private _endorsedBy As String

    ''' <summary>
    ''' Returns this entity if ApprovedMeOrDependentEntity finds it approved. Otherwise it returns
    ''' the first direct sub-entity found approved, or Nothing. Delete uses this to block deletion.
    ''' </summary>
    Friend Overridable Function ApprovedMeOrDependentOrLowerEntity() As EntityInModel
        Dim AlteredEntity As EntityInModel

        AlteredEntity = ApprovedMeOrDependentEntity()

        If AlteredEntity Is Nothing Then
            'if I am not approved, check whether any of my subentities are

            For Each Entity As EntityInModel In SubEntities
                AlteredEntity = Entity.ApprovedMeOrDependentEntity
                If AlteredEntity IsNot Nothing Then Return AlteredEntity
            Next

            'none of my dependent entities is approved
            Return Nothing
        Else
            Return AlteredEntity
        End If

    End Function


    ''' <summary>
    ''' The base version returns this entity when it is not Working; overrides can also report
    ''' dependents.
    ''' </summary>
    Protected Overridable Function ApprovedMeOrDependentEntity() As EntityInModel

        If ApprovalStatus = ApprovalStates.Working Then
            Return Nothing
        Else
            Return Me
        End If

    End Function

#Region " About functionality "

#Region " Approval Terminology "
    '   Approval process is in 3 stages - Submitted, Approved & Endorsed
    '       Each element (Reservoir, Well, Node etc) can have its ApprovalStatus property changed
    '           from Working -> Submitted  -> Approved -> Endorsed

    '   ApprovalStatus covers all 4 states & is set by EntityInModel.ApprovalStatus / EntityInModel.SetApprovalStatusWithChecks
    '       This property can take 4 values :   . Working = (-1)    ' The Entity can be modified, deleted and have settings copied to it
    '                                           . Submitted = 0     ' The Entity has been submitted
    '                                           . Approved = 1      ' The Entity has passed 1st level of approval (needs Approver rights)
    '                                           . Endorsed = 2      ' The Entity has passed 2nd level of approval (needs Endorser rights)

    '   ApprovalColor :  one step in progress bar for approval of an Entity
    '                   Can take 1 of 4 values, which are associated with Entity's 4 ApprovalStates :   . Working =        ' White background
    '                                                                                                   . Submitted =      ' Pale Red background
    '                                                                                                   . Approved =       ' Yellow background
    '                                                                                                   . Endorsed =       ' Pale Green background

#End Region
    ''' <summary>
    ''' The values are ordered and consecutive, so "&gt; Working" means any approval stage and a
    ''' one-stage advance is a difference of 1.
    ''' </summary>
    Public Enum ApprovalStates As Integer

        Working = -1    ' The Entity can be modified
        Submitted = 0   ' The Entity has been submitted
        Approved = 1    ' The Entity has passed 1st level of approval
        Endorsed = 2    ' The Entity has passed 2nd level of approval
    End Enum

    ''' <summary>
    ''' Background colour for each status, chosen by ApprovalColor.
    ''' </summary>
    Public Structure ApprovalColors
        Public Shared ReadOnly Working As System.Drawing.Color = Drawing.Color.White
        Public Shared ReadOnly Submitted As System.Drawing.Color = Drawing.Color.LightSalmon
        Public Shared ReadOnly Approved As System.Drawing.Color = Drawing.Color.Yellow
        Public Shared ReadOnly Endorsed As System.Drawing.Color = Drawing.Color.LightGreen
    End Structure


#End Region

#Region " Object creation, busines logic & validation "

    ''' <summary>
    ''' Counts only direct sub-entities whose status equals the given state.
    ''' </summary>
    Public Function SubEntityCountByApprovalStatus(ByVal approvalState As ApprovalStates) As Integer
        Dim SubEntityCount As Integer = 0
        For Each SubEntity As EntityInModel In SubEntities
            If SubEntity.ApprovalStatus = approvalState Then
                SubEntityCount += 1
            End If
        Next
        Return SubEntityCount
    End Function

    ''' <summary>
    ''' Does nothing if the status is unchanged. Endorsed needs Endorser rights and Approved needs
    ''' Approver rights. Submitted checks a privilege only for exact Well, Node, PlannedChange or
    ''' Curb types. Returning to Working needs no right.
    ''' </summary>
    Public Overridable Sub SetApprovalStatusWithChecks(ByVal NewStatus As ApprovalStates)
        If NewStatus <> _approvalStatus Then
            Dim HasRights As Boolean = True
            Dim EntityType As Type

            Select Case NewStatus
                Case ApprovalStates.Endorsed
                    If Not ParentModel.Database.Endorser Then HasRights = False
                Case ApprovalStates.Approved
                    If Not ParentModel.Database.Approver Then HasRights = False
                Case ApprovalStates.Submitted
                    EntityType = Me.GetType
                    If EntityType Is GetType(Well) Then
                        If Not ParentModel.Database.SubmitWellsPrivs Then HasRights = False
                    ElseIf EntityType Is GetType(Node) Then
                        If Not ParentModel.Database.SubmitNodesPrivs Then HasRights = False
                    ElseIf EntityType Is GetType(PlannedChange) Or EntityType Is GetType(Curb) Then
                        If Not ParentModel.Database.SubmitModificationsPrivs Then HasRights = False
                    End If
            End Select

            If Not HasRights Then
                Throw New ApplicationException("You do not have sufficient rights to change the Approval level for '" & Name & "' from " & _approvalStatus.ToString & " to " & NewStatus.ToString & ".")
            End If

            ' A non-Working target must be exactly one stage ahead. Working to Submitted gives 0 -
            ' (-1) = 1 and is allowed; Submitted to Endorsed gives 2 and Approved to Submitted
            ' gives -1, and both throw. Any status may go back to Working.
            Dim StatusStep As Integer
            If NewStatus > ApprovalStates.Working Then
                StatusStep = CInt(NewStatus) - CInt(_approvalStatus)
                If StatusStep > 1 OrElse StatusStep < 0 Then
                    Throw New ApplicationException(Name & " is currently " & _approvalStatus.ToString & ". It can not be set to " & NewStatus.ToString & ".")
                End If
            End If

            ' A return to Working stamps nothing and keeps the old stamps, which the getters then
            ' hide.
            Select Case NewStatus
                Case ApprovalStates.Submitted
                    _submittedDate = Now
                    _submittedBy = FutureApp.UserName
                Case ApprovalStates.Approved
                    _approvedDate = Now
                    _approvedBy = FutureApp.UserName
                Case ApprovalStates.Endorsed
                    _endorsedDate = Now
                    _endorsedBy = FutureApp.UserName
            End Select

            _approvalStatus = NewStatus
            ParentModel.RaiseEntityChanged(New FutureEventArgs(Me))
        End If
    End Sub

    ''' <summary>
    ''' No rights, step checks or event; callers use it for direct resets.
    ''' </summary>
    Public Property ApprovalStatus As ApprovalStates
        Get
            Return _approvalStatus
        End Get
        Set(ByVal value As ApprovalStates)
            _approvalStatus = value
        End Set
    End Property

    Public ReadOnly Property ApprovalColor As System.Drawing.Color
        Get
            Select Case _approvalStatus
                Case ApprovalStates.Submitted
                    Return ApprovalColors.Submitted
                Case ApprovalStates.Approved
                    Return ApprovalColors.Approved
                Case ApprovalStates.Endorsed
                    Return ApprovalColors.Endorsed
                Case Else
                    ' Covers Working and any other value.
                    Return ApprovalColors.Working
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Shown only from Submitted upward; otherwise DateTime.MinValue. The Approved and Endorsed
    ''' values below follow the same rule from their own stage.
    ''' </summary>
    Public Property SubmittedDate As DateTime
        Get
            If ApprovalStatus > ApprovalStates.Working Then
                Return _submittedDate
            Else
                Return DateTime.MinValue
            End If
        End Get
        Set(ByVal value As DateTime)
            _submittedDate = value
        End Set
    End Property

    Public Property ApprovedDate As DateTime
        Get
            If ApprovalStatus > ApprovalStates.Submitted Then
                Return _approvedDate
            Else
                Return DateTime.MinValue
            End If
        End Get
        Set(ByVal value As DateTime)
            _approvedDate = value
        End Set
    End Property

    Public Property EndorsedDate As DateTime
        Get
            If ApprovalStatus > ApprovalStates.Approved Then
                Return _endorsedDate
            Else
                Return DateTime.MinValue
            End If
        End Get
        Set(ByVal value As DateTime)
            _endorsedDate = value
        End Set
    End Property

    ''' <summary>
    ''' Shown only from Submitted upward; otherwise an empty string, as for the other names below.
    ''' </summary>
    Public Property SubmittedBy As String
        Get
            If ApprovalStatus > ApprovalStates.Working Then
                Return _submittedBy
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            _submittedBy = value
        End Set
    End Property

    Public Property ApprovedBy As String
        Get
            If ApprovalStatus > ApprovalStates.Submitted Then
                Return _approvedBy
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            _approvedBy = value
        End Set
    End Property

    Public Property EndorsedBy As String
        Get
            If ApprovalStatus > ApprovalStates.Approved Then
                Return _endorsedBy
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            _endorsedBy = value
        End Set
    End Property

    ''' <summary>
    ''' Null dates become 1/1/1900 and null names become empty. The status comes from the first
    ''' empty name field in order; for example, CompletedBy and ApprovedBy filled with EndorsedBy
    ''' empty gives Approved. Dates play no part.
    ''' </summary>
    Public Sub ReadApprovalInfoFromRecordSet(ByVal RS As FutureRecordSet)
        _submittedDate = Utilities.RemoveDBNullsFromDate(RS.Fields("CompletedDate").Value, #1/1/1900#)
        _submittedBy = Utilities.RemoveDBNullsFromString(RS.Fields("CompletedBy").Value, "")
        _approvedDate = Utilities.RemoveDBNullsFromDate(RS.Fields("ApprovedDate").Value, #1/1/1900#)
        _approvedBy = Utilities.RemoveDBNullsFromString(RS.Fields("ApprovedBy").Value, "")
        _endorsedDate = Utilities.RemoveDBNullsFromDate(RS.Fields("EndorsedDate").Value, #1/1/1900#)
        _endorsedBy = Utilities.RemoveDBNullsFromString(RS.Fields("EndorsedBy").Value, "")

        If Len(_submittedBy) = 0 Then
            _approvalStatus = ApprovalStates.Working
        ElseIf Len(_approvedBy) = 0 Then
            _approvalStatus = ApprovalStates.Submitted
        ElseIf Len(_endorsedBy) = 0 Then
            _approvalStatus = ApprovalStates.Approved
        Else
            _approvalStatus = ApprovalStates.Endorsed
        End If
    End Sub

    ''' <summary>
    ''' Declares the six approval columns with empty values and their types. The names match those
    ''' used by ReadApprovalInfoFromRecordSet and filled by WriteApprovalInfoToSqlInsertion.
    ''' </summary>
    Friend Shared Sub AddApprovalInfoToSqlInsertion(ByVal SQLInsertStringFromParent As SqlInsertion)
        SQLInsertStringFromParent.AddField("CompletedBy", Nothing, FutureDataType.ftString)   ' Initial state - submitted by & date
        SQLInsertStringFromParent.AddField("CompletedDate", Nothing, FutureDataType.ftDate)

        SQLInsertStringFromParent.AddField("ApprovedBy", Nothing, FutureDataType.ftString)    ' initialise approval state - approved by & date
        SQLInsertStringFromParent.AddField("ApprovedDate", Nothing, FutureDataType.ftDate)
        SQLInsertStringFromParent.AddField("EndorsedBy", Nothing, FutureDataType.ftString)   ' Final state  - endorsed by & date
        SQLInsertStringFromParent.AddField("EndorsedDate", Nothing, FutureDataType.ftDate)
    End Sub

    ''' <summary>
    ''' Writes through the hiding getters, so stages not reached store MinValue or an empty name.
    ''' Reading them back gives the same status.
    ''' </summary>
    Friend Sub WriteApprovalInfoToSqlInsertion(ByVal SQLInsertStringFromParent As SqlInsertion)
        SQLInsertStringFromParent.ChangeValue("CompletedBy", SubmittedBy)
        SQLInsertStringFromParent.ChangeValue("CompletedDate", SubmittedDate)

        SQLInsertStringFromParent.ChangeValue("ApprovedBy", ApprovedBy)
        SQLInsertStringFromParent.ChangeValue("ApprovedDate", ApprovedDate)

        SQLInsertStringFromParent.ChangeValue("EndorsedBy", EndorsedBy)
        SQLInsertStringFromParent.ChangeValue("EndorsedDate", EndorsedDate)
    End Sub

#Region " Copy / Paste functionality "
    ''' <summary>
    ''' Copies through the source's hiding getters, so stages the source has not reached arrive as
    ''' MinValue or empty. No rights check is made and no event is raised.
    ''' </summary>
    Public Sub ApplyApprovalSettingsFrom(ByVal AnotherEntity As EntityInModel)

        With AnotherEntity
            _approvalStatus = .ApprovalStatus

            _submittedDate = .SubmittedDate
            _approvedDate = .ApprovedDate
            _endorsedDate = .EndorsedDate

            _submittedBy = .SubmittedBy
            _approvedBy = .ApprovedBy
            _endorsedBy = .EndorsedBy
        End With

    End Sub

#End Region

    ''' <summary>
    ''' One line for each stage reached, oldest first; Working gives an empty string.
    ''' </summary>
    Public ReadOnly Property ApprovalDetailsText As String
        Get
            Dim Details As New System.Text.StringBuilder
            Select Case ApprovalStatus
                Case ApprovalStates.Submitted
                    Details.AppendFormat("Submitted by: {0} on {1}", SubmittedBy, ToFUTUREStoredDateFormat(SubmittedDate))
                Case ApprovalStates.Approved
                    Details.AppendFormat("Submitted by: {0} on {1}", SubmittedBy, ToFUTUREStoredDateFormat(SubmittedDate))
                    Details.AppendLine()
                    Details.AppendFormat("Approved by: {0} on {1}", ApprovedBy, ToFUTUREStoredDateFormat(ApprovedDate))
                Case ApprovalStates.Endorsed
                    Details.AppendFormat("Submitted by: {0} on {1}", SubmittedBy, ToFUTUREStoredDateFormat(SubmittedDate))
                    Details.AppendLine()
                    Details.AppendFormat("Approved by: {0} on {1}", ApprovedBy, ToFUTUREStoredDateFormat(ApprovedDate))
                    Details.AppendLine()
                    Details.AppendFormat("Endorsed by: {0} on {1}", EndorsedBy, ToFUTUREStoredDateFormat(EndorsedDate))
                Case ApprovalStates.Working
            End Select
            Return Details.ToString
        End Get
    End Property

#End Region


End Class
