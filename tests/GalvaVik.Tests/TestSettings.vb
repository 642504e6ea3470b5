' WinForms under Mono allows one UI thread at a time: the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
