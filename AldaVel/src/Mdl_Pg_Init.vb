' Holds two program-wide integer values as Friend fields.
Option Strict On
Option Explicit On

Module Mdl_Pg_Init

    Friend IntPub_ProgramSerialNo As Int32 = 78979131
    Friend IntPub_ProgramSerialNoDummy As Int32 = 34692135

End Module
