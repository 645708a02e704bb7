' Defines the contract for a bootloader driver: check availability, program or read back up to
' eleven stored files, and switch the bootloader on or off. Implementations ask for confirmation
' and report progress through events, and a handler can stop an operation by setting Cancel on
' their CancelEventArgs. BootloaderContent carries the enable and read-back flags plus one
' BootloaderItemInfo per slot.
Imports System.ComponentModel
Namespace Driver
  Public Interface BootloaderInterface
#Region "public fucntions"
    Function GetBootloaderAvailable() As Boolean

    Sub Program(ByVal Content As BootloaderContent)
    Function Readback(ByVal getBinaryFiles As Boolean) As BootloaderContent
    Sub Enable(ByVal enable As Boolean)
#End Region
#Region "Events"
    Event BootloaderFeedback(ByVal feedback As FeedBackEnum, ByVal e As CancelEventArgs)
    Event BootloaderProgress(ByVal value As Single, ByVal e As CancelEventArgs)
#End Region

#Region "Data Definitions"
    Class BootloaderContent
      Public Class BootloaderItemInfo
        Public Property Filename() As String
        Public Property FileSize() As Int32
        Public Property LastWriteTime() As Date
        Public Property Binfile() As Byte()
      End Class

      Public Property Enabled() As Boolean

      Public Property ReadBackAllowed() As Boolean

      ''' <summary>
      ''' Bound 10 gives eleven slots. The constructor fills each slot with an item whose Filename
      ''' is empty, so an unused slot is never Nothing.
      ''' </summary>
      Public BootloaderItems(10) As BootloaderItemInfo
      Public Sub New()
        For i As Integer = 0 To BootloaderItems.Length - 1
          BootloaderItems(i) = New BootloaderItemInfo
          BootloaderItems(i).Filename = String.Empty
        Next
      End Sub
    End Class
    Enum FeedBackEnum
      System_Not_Initialized
      System_Has_No_Bootloader
      ' Asks the handler to confirm booting the bootloader (raised as System_Not_Initialized).
      confirmBTL = System_Not_Initialized
    End Enum
#End Region
  End Interface
  Public Class BootloaderNotAvailableException
    Inherits SystemException
    Public Sub New()
    End Sub
    Public Overrides ReadOnly Property Message() As String
      Get
        Return "AlreVia system has no bootloader."
      End Get
    End Property
  End Class
End Namespace
