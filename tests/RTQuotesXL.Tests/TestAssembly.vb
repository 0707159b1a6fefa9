' The forms share one Windows Forms runtime (libgdiplus under Mono), which does not take tests in parallel.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
