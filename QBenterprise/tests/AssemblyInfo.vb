<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCaseOrderer("QBenterprise.Tests.ByName", "QBenterprise.Tests")>
