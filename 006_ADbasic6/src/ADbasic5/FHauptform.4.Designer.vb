Imports System.Windows.Forms


Namespace ADbasic5
Partial Class FHauptform
    Inherits System.Windows.Forms.Form

#Region "Auflistungstypen"
    Public Enum eFileAction
        [New]
        Open
        Close
        Save
        SaveAs
        AddToProject
        Print
        PrintSofort
        PrintPreview
        PrinterSetup
    End Enum
    Public Enum eWindowAction
        Cascade
        TileVertical
        TileHorizontal
        CloseAll
        ArrangeIcons
    End Enum
    Public Enum eOptionsAction
        Compiler
        Process
        Settings
    End Enum
    Public Enum eToolsAction
        Bootloader
        LoadBinFile
    End Enum
    Public Enum eProjectAction
        [New]
        Open
        Close
        Save
        SaveAs
        SaveAllFilesOfProject
        MakeBinAll
        MakeBinAllSelected
        CompileSelected
        LoadSelected
        Settings
    End Enum
    Public Enum eTypErstellung
        [Compile]
        [MakeLib]
        [MakeBin]
        [Scan]
        CreateCallTreeInfoFile
    End Enum
#End Region




End Class
End Namespace
