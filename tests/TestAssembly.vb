' The tests share loopback ports, the library's log file and Shared state of the library: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
