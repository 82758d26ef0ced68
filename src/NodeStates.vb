''' <summary>
''' Whole-number values; Enabled at 10 is the highest, ShutInForCurrentTimestep at 9 the next.
''' </summary>
Public Enum NodeStates
    Disabled = 0.0#         ' User option to disable the node
    AncestorDisabled = 1.0# ' One of the ancestors has been disabled by the user
    Abandoned = 2.0#        ' One of the descendant has a state>3 
    AbandonedInImpactCalculation = 3.0# ' One of the descendant has a state>3 
    ShutInUntilFurtherNotice = 4.0# ' Shut in with no restart planned: at or below this a well is out of the forecast
    PossiblyConnected = 5.0#        ' Above this a node counts as enabled in its collective status
    ''' <summary>
    ''' The pump and compressor linearisations exit early on this state.
    ''' </summary>
    ShutInForCurrentTimestep = 9.0# ' one of the ancestors has a non-positive reference rate
    Enabled = 10.0#
    SteadyState = Enabled           ' Producing wells, the ones that set the pressure range of their manifold
End Enum
