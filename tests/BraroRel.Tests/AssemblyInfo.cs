// The tests share the data model (Daten.Instance) and the server address (Http.ServerUrl).
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
