' The program keeps its competition in shared module fields and default form instances, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
