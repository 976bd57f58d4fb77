' The tests share one running program and one database, and Mono's test host can deadlock when
' one test starts a process while others load classes: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
