''' <summary>
''' Image indexes for database items. No member has the value 3, 4, 8 or 9.
''' </summary>
Public Enum ImageIndexForDbItem
    Folder
    Model
    Spectre
    UserGroup = 5
    Asset = 6
    HistoricalOrWellTestSpectre
    Scenario = 10
    Forecast
    Unknown
    Spreadsheet
    Image
    Pipeline
End Enum
