Imports Xunit

' The suite's debug log is one per process, and several jobs under test write to it: the tests run
' one at a time so that a test reading the log sees only its own entries.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
