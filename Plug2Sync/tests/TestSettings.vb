' The program keeps its state in modules (the active drive, the PC database), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
