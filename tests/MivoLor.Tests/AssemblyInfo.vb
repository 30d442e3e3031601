' The library keeps its state in shared globals: the tests must not run side by side.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
