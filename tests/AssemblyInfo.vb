' The tests share the program's modules, its main window and the CAD stand-in's one session, so
' they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
