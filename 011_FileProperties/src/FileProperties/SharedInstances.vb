' Holds one FileMetadataReader shared program-wide, so found column indexes persist.
Namespace FileProperties
Module SharedInstances
    Public Reader As New FileMetadataReader
End Module
End Namespace
