' The tests share the program's Module1 state, its files beside the exe and Mono's WinForms, which
' keeps one message loop per thread: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
