''' <summary>
''' The CAD platform the jobs are made for. My.Settings stores it as its number, so the order stays.
''' </summary>
Public Enum GarbeRenPlatform
    AutoCAD
    Revit
End Enum

''' <summary>
''' The kind of job a dispatch note carries, written into the note by name.
''' </summary>
Public Enum JobType
    Lot
    Master
End Enum
