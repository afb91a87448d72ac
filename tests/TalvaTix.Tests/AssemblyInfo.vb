' Forms created in parallel crash Mono's test host.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
