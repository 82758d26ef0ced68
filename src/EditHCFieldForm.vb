Friend Class EditHCFieldForm
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.         
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' hide tabs, not relevant for HCField
        ScenarioSelection.Enabled = False
        ScenarioSelection.Visible = False
        CopyToAllScenariosButton.Enabled = False
        CopyToAllScenariosButton.Visible = False

        ' Name edits are committed by the base-class EntityName_Validating handler when focus
        ' leaves the box.
        AddHandler HCFieldNameTextBox.Validating, AddressOf EntityName_Validating

    End Sub

    Public ReadOnly Property GUIHCField() As HCField
        Get
            Return (CType(MyModelEntity, HCField))
        End Get
    End Property

    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        HCFieldNameTextBox.BackColor = commonPropertiesColor
    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        HCFieldNameTextBox.Text = GUIHCField.Name
    End Sub

    ''' <summary>
    ''' This writes nothing, because the name, the only editable value, is written by the Validating
    ''' handler.
    ''' </summary>
    Friend Overrides Sub WriteFormDataToEntity()
    End Sub

End Class
