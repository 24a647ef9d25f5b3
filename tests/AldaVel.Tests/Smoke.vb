' The program keeps its state in modules (Mdl_Common), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
