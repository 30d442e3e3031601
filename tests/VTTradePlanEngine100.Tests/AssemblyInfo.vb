' Mono's Windows Forms runs on one thread: the form tests must not run side by side.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
