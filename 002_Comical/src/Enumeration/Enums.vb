' Defines the enumerations the program shares for log levels, splash messages, comic categories,
' list icons, archive and update options, tray icons, user actions and host platforms. They hold
' no logic; members without an explicit value count up from the one before, and a few explicit
' values leave gaps in the numbering.
Option Strict On

Namespace Enumeration

    Public Enum LogType
        Information
        Question
        Warning
        Fatal
        ''' <summary>
        ''' Debug is pinned to 9, so 4 to 8 have no member while Information to Fatal stay 0 to 3.
        ''' </summary>
        Debug = 9
    End Enum

    Public Enum SplashTextType
        Information
        Success
        Fatal
        Hide
    End Enum

    Public Enum ComicsCategory
        AllComics
        DefaultComics
        MyComics
        MyFavouriteComics
        VirtualComics = 4
        ''' <summary>
        ''' EditorPicks is 6 and RatingEveryone 8, so 5 and 7 have no member; RatingTeen and
        ''' RatingAdult follow as 9 and 10.
        ''' </summary>
        EditorPicks = 6
        RatingEveryone = 8
        RatingTeen
        RatingAdult
    End Enum

    Friend Enum Direction
        [In]
        Out
    End Enum

    Public Enum ListviewItemImage
        Blank
        Checking
        Download
        Updated
        UpdatedDownloaded
        Fail
        Favourite
        FavouriteUpdated
        FavouriteUpdatedDownloaded
        Virtual
        VirtualFavourite
        VirtualChecking
        VirtualFailed
    End Enum

    Friend Enum ReportType
        Ended
        NotWorking
    End Enum

    ''' <summary>
    ''' Marked serializable, so stored data holds the underlying number, and reordering these
    ''' members would change what saved values mean.
    ''' </summary>
    <Serializable()> Public Enum ImagePosition
        TopLeft
        MiddleCentre
    End Enum

    Public Enum UpdateCheckType
        CurrentCategory
        Favourites
    End Enum

    Public Enum VirtualGrouping
        Top
        Bottom
        Mix
    End Enum

    Public Enum ArchiveComparison
        Filesize
        CRC32
    End Enum

    Public Enum ArchiveComicsType
        None
        All
        Favourites
    End Enum

    Friend Enum SystrayIcon
        Comical
        ComicalNew
    End Enum

    Friend Enum VirtualType
        Unknown
        Copy
        Link
    End Enum

    Public Enum Action
        [Nothing]
        Minimise
        [Exit]
        ViewNextNewComic
        ViewComicWebsite
        ClearComic
    End Enum

    Public Enum OsPlatform
        Windows
        Linux
        MacOSX
    End Enum

End Namespace
