' The tests share the program's globals (gDBConfigMgr) and the configuration files beside the
' test assembly, so they run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
