''' <summary>
''' Topic ids of the help file for the forms that name their topic instead of giving the number
''' (see frmMainV2.SetHelpTopicID).
''' </summary>
Public Enum HelpTopics
    ForecastsForm = 1060
    Load_Images_That_Accompany_Futures_or_Runs = 1061
End Enum
