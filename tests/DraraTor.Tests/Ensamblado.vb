' The tests share one running service and its database (parameters, counters): run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
