' Mono's runtime crashed now and then (SIGSEGV) when the test classes ran side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
