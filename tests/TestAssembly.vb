' The program keeps its state in globals (FutureApp, fMainForm, MyFutureUserSettings), so the
' test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
