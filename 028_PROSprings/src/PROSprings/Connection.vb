' Declares the Connection module in the PROSprings namespace, with no members of its own.
Imports IPROMain
Imports DordaTra
Imports plot
Imports ICAOCommon
Namespace PROSprings
Module Connection

End Module
End Namespace
