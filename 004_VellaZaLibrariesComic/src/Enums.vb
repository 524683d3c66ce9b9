''' <summary>
''' Declares integer-backed enumerations with explicit values, so each member keeps a fixed number
''' when stored or cast to Integer.
''' </summary>
Public Enum AltText As Integer
    None = 0
    Alt = 1
    Title = 2
End Enum

''' <summary>
''' None is zero, so an unassigned DevelopersLogType variable reads as None.
''' </summary>
Public Enum DevelopersLogType As Integer
    None = 0
    Started = 1
    RedirectUrl = 2
    RedirectUrlMatch = 3
    RedirectUrls = 4
    RedirectUrlsMatches = 5
    RedirectUrlsMatch = 6
    ImageFilesMatches = 7
    ImageFilesMatch = 8
    ImageFiles = 9
    Finished = 10
End Enum

''' <summary>
''' LoadImage reports image load failures with Fatal.
''' </summary>
Public Enum LogType As Integer
    Information = 0
    Question = 1
    Warning = 2
    Fatal = 3
End Enum

Public Enum Rating As Integer
    Everyone = 0
    Teen = 1
    Adult = 2
End Enum

Public Enum RedirectUrlType As Integer
    Auto = 0
    Image = 1
    Page = 2
End Enum

''' <summary>
''' An unset VersionMode defaults to Full, its zero member.
''' </summary>
Public Enum VersionMode As Integer
    Full = 0
    FileName = 1
End Enum
