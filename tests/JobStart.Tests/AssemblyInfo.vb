' The tests share one database and the data layer's shared connection, and show message boxes on
' the test thread: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
