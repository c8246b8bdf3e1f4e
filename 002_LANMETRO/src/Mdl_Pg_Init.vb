''' <summary>
''' Holds two integer values, declared Friend so any code in this assembly can read them.
''' </summary>
Friend Module Mdl_Pg_Init
Friend IntPub_ProgramSerialNo As Integer = 76967891
Friend IntPub_ProgramSerialNoDummy As Integer = 59667899
End Module
