' WinForms under Mono hangs when tests run in parallel.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
