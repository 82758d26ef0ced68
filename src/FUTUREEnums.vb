''' <summary>
''' Enumerations for asset kinds, browser roles and modes, start-up preferences, linear solver
''' choices, work-item scheduling constraints, overwrite-or-copy choices, run start-up items and
''' imported flow entity types.
''' </summary>
Public Enum ftAssetType
    Well
    Reservoir
    Platform
    Field
    Lease
    Country
End Enum
Public Enum ftBrowserRoles
    ftExplore
    ftOpenDialog
    ftSaveAsDialog
End Enum
Public Enum ftrBrowserMode
    Open
    SaveAs
End Enum
Public Enum StartUpPreferences
    ''' <summary>
    ''' Numbering starts at 1, so the members run 1 to 4 and none has the value 0, which is the
    ''' default of an unset field.
    ''' </summary>
    NewRun = 1
    MostRecentDatabase
    MostRecentRun
    EmptyMainForm
End Enum
Public Enum LinearSolvers
    EvvezoSimplex
    HighsSimplex
    HighsInteriorPoint
End Enum
Public Enum WorkItemConstraintTypes
    AsSoonAsPossible
    AsLateAsPossible
    MustStartOn
    MustFinishOn
    StartNoEarlierThan
    StartNoLaterThan
    FinishNoEarlierThan
    FinishNoLaterThan
End Enum
Public Enum OverwriteOrCreateCopyStates
    Unspecified
    Overwrite
    CreateCopy
End Enum
Public Enum RunStartUpItems
    WellApprovalManager
    Reservoirs
    Networks
    None
End Enum
''' <summary>
''' An entity IMPORTED from FUTURE can be an isolated model of a reservoir, PIPE-SIM or FORECAST-OMW model
''' </summary>
Public Enum FprFlowType
    Pipe
    Reservoir
    Manifold
    LiftGasBhp
    LiftGasOilRate
End Enum
