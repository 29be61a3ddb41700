' Byte-sized lifecycle states of a transaction ID, stored as 1 to 5.
Imports System

Public Enum TIDStatus As Byte
    Created = 1
    Executed = 2
    Comitted = 3
    RolledBack = 4
    Confirmed = 5
End Enum
