' The tests share one database and one display, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
