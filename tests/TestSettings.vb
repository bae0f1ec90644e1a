' The tests share the SQL Server stand-in and WinForms state, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
