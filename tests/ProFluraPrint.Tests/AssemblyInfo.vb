' The reports read the shared data model (Daten.Instance), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
