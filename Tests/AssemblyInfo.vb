' Mono's Windows Forms runs one message loop at a time: tests that show forms must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
