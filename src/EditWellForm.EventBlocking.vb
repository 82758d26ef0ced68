Partial Friend Class EditWellForm

    ''' <summary>
    ''' Stops the control handlers from writing back to the well while the form sets its own
    ''' control values. The counter records whether this call raised the guard, so only the
    ''' matching UnblockMyEvents lowers it and nested blocking is undone in pairs.
    ''' </summary>
    Private Sub BlockMyEvents(ByRef BlockingCounter As Integer)
        If Not m_ReadingFormDataFromEntity Then
            m_ReadingFormDataFromEntity = True
            BlockingCounter += 1
        End If
    End Sub

    ''' <summary>
    ''' Lowers the guard raised by the BlockMyEvents call given the same counter.
    ''' </summary>
    Private Sub UnblockMyEvents(ByRef BlockingCounter As Integer)
        If BlockingCounter > 0 Then
            BlockingCounter -= 1
            m_ReadingFormDataFromEntity = False
        End If
    End Sub

End Class
