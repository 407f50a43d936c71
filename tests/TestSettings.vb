Imports Xunit

' The program keeps global state (the error log, goGlobals, Windows Forms): tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
