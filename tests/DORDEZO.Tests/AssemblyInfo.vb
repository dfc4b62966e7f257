' Test classes share module state of the add-in (mdlShared.Application, EditWorkspace, ...): run them one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
