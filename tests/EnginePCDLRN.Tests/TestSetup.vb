' Forms, the host stand-in's process and the registry are shared by all tests: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
