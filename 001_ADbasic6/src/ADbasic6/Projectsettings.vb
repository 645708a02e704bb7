' Keeps per-project compiler and debug settings and moves them between the project and the
' compiler options and main forms. Vor_dem_Speichern copies every current value out of both forms,
' whatever the Store flags say. Nach_dem_Laden pushes a value back only when its Store flag is
' set. The five Store flags with explicit setters, and Description, raise EinstellungenGeaendert
' only when their value really changes; all other properties change silently.
Imports ADbasic6
Imports ADbasic6.FHauptform

Namespace ADbasic6
Public Class Projectsettings
  Private _StoreDeviceNo As Boolean = False 'nur wenn true, dann vom Projekt vorgegebene Einstellungen verwenden.
  Private _OtherFiles As New List(Of String)
  Private _StoreADwinSystem As Boolean = False
  Private _StoreProcessor As Boolean = False
  Private _Description As String
  Private _StoreDebugMode As Boolean = False
  Public Property DebugMode As Boolean
  Private _Prebuild As New List(Of String)
  Private _Postbuild As New List(Of String)
  Private _StoreStackTest As Boolean = False
  Public Property ADsimImportBlockCaptions As Boolean = False

  ''' <summary>
  ''' The getter always returns a fixed string and the setter discards its input, so assigning a
  ''' different format version has no effect.
  ''' </summary>
  Public Property Settingformatversion() As String
    Get
      Return "1.0.0.1"
    End Get
    Set(ByVal value As String)
    End Set
  End Property

  Public Property TimingAnalyzer As Boolean = False
  Private _StoreTimingAnalyzer As Boolean = False
  Property Processor As Integer
  Property ADwinSystem As Integer
  Property DeviceNo As Short
  Property StackTest As Boolean


  Public Sub Nach_dem_Laden(ByVal CO As FCompilerOptions, ByVal FH As FHauptform)
    ' Tracks whether the device number, or the system and processor, were pushed into the options
    ' form, so that Check_Settings runs once and only in that case.
    Dim Neustart_Abgeschlossen As Boolean = False
    If StoreDeviceNo Then
      CO.shtDeviceNo = Me.DeviceNo
      Neustart_Abgeschlossen = True
    End If
    If StoreADwinSystem Then
      CO.intADwinSystem = Me.ADwinSystem
      CO.intProcessor = Me.Processor
      Neustart_Abgeschlossen = True
    End If
    If Neustart_Abgeschlossen Then CO.Check_Settings()

    If StoreDebugMode Then
      FH.SetDebugMode(Me.DebugMode)
    End If
    If StoreTimingAnalyzer Then
      FH.SetTimingAnalyzer(Me.TimingAnalyzer)
    End If

    If StoreStackTest Then
      ' The processor is checked as it stands after the restore above, so a restored processor
      ' decides whether the stack test is applied; any value other than 12 or 121 leaves it
      ' untouched.
      If CO.intProcessor = 12 Then FH.SetStackTest(Me.StackTest)
      If CO.intProcessor = 121 Then FH.SetStackTest(Me.StackTest)
    End If
    If StoreTiCoProcessor Then CO.ComboBoxTiCo.Text = TiCoProcessor
    If StoreModuleAddress Then CO.intModulAddress = ModuleAddress
  End Sub

  Public Sub Vor_dem_Speichern(ByVal CO As FCompilerOptions, ByVal FH As FHauptform)
    ' Values are captured unconditionally; the Store flags only decide what Nach_dem_Laden applies
    ' later.
    DeviceNo = CO.shtDeviceNo
    ADwinSystem = CO.intADwinSystem
    Processor = CO.intProcessor

    DebugMode = FH.ActionDebugDebugMode.Checked
    StackTest = CO.Stack_Test
    _TimingAnalyzer = FH.ActionDebugTimingAnalyser.Checked
    ' This goes through the validating setter, so any combo text other than TiCo1 or TiCo2,
    ' including an empty one, is stored as TiCo1.
    TiCoProcessor = CO.ComboBoxTiCo.Text
    ModuleAddress = CO.intModulAddress
  End Sub

  Property StoreDeviceNo() As Boolean
    Get
      Return _StoreDeviceNo
    End Get
    Set(ByVal value As Boolean)
      ' Assigning the same value again raises no event.
      If value <> _StoreDeviceNo Then
        _StoreDeviceNo = value
        Ereignis_EinstellungenGeaendert_ausloesen()
      End If
    End Set
  End Property

  Property StoreADwinSystem() As Boolean
    Get
      Return _StoreADwinSystem
    End Get
    Set(ByVal value As Boolean)
      If _StoreADwinSystem <> value Then
        _StoreADwinSystem = value
        Ereignis_EinstellungenGeaendert_ausloesen()
      End If
    End Set
  End Property
  Property StoreDebugMode() As Boolean
    Get
      Return _StoreDebugMode
    End Get
    Set(ByVal value As Boolean)
      If _StoreDebugMode <> value Then
        _StoreDebugMode = value
        Ereignis_EinstellungenGeaendert_ausloesen()
      End If
    End Set
  End Property

  Property StoreStackTest() As Boolean
    Get
      Return _StoreStackTest
    End Get
    Set(ByVal value As Boolean)
      If _StoreStackTest <> value Then
        _StoreStackTest = value
        Ereignis_EinstellungenGeaendert_ausloesen()
      End If
    End Set
  End Property

  Property StoreTimingAnalyzer() As Boolean
    Get
      Return _StoreTimingAnalyzer
    End Get
    Set(ByVal value As Boolean)
      If _StoreTimingAnalyzer <> value Then
        _StoreTimingAnalyzer = value
        Ereignis_EinstellungenGeaendert_ausloesen()
      End If
    End Set
  End Property

  Property Description() As String
    Get
      Return _Description
    End Get
    Set(ByVal value As String)
      ' Line endings are normalized before comparing: CR is removed, then each LF becomes CR LF,
      ' so "a CR LF b LF c" ends up as "a CR LF b CR LF c". Re-assigning the same text with other
      ' line endings therefore raises no event.
      value = value.Replace(Chr(13), "")
      Dim Beschreibung As String = value.Replace(Chr(10), Chr(13) + Chr(10))
      If _Description <> Beschreibung Then
        _Description = Beschreibung
        Ereignis_EinstellungenGeaendert_ausloesen()
      End If
    End Set
  End Property

  ' TiCo processor and module address (from 006's Projectsettings; used by FProject and FProjectSettings).
  Public Property StoreTiCoProcessor As Boolean = False
  Public Property TiCoProcessor As String
    Get
      Return _TiCoProcessor
    End Get
    Set(value As String)
      If value = "TiCo1" Or value = "TiCo2" Then
        _TiCoProcessor = value
      Else
        _TiCoProcessor = "TiCo1"
      End If
    End Set
  End Property
  Private _TiCoProcessor As String

  Public Property StoreModuleAddress As Boolean = False
  Public Property ModuleAddress As Integer
    Get
      Return _ModuleAddress
    End Get
    Set(value As Integer)
      ' Out-of-range values fall back to 1 rather than being clamped to the nearest bound: 0 and
      ' 16 both become 1, while 7 is kept.
      If value < 1 Or value > 15 Then
        value = 1
      End If
      _ModuleAddress = value
    End Set
  End Property
  Private _ModuleAddress As Integer

  Public Event EinstellungenGeaendert(ByVal sender As Object)

  Public Sub Ereignis_EinstellungenGeaendert_ausloesen()
    RaiseEvent EinstellungenGeaendert(Me)
  End Sub

  ''' <summary>
  ''' The list itself is returned, so callers edit it in place, and no change event is raised for
  ''' those edits.
  ''' </summary>
  Public ReadOnly Property OtherFiles() As List(Of String)
    Get
      Return _OtherFiles
    End Get
  End Property
  Public ReadOnly Property PreBuild() As List(Of String)
    Get
      Return _Prebuild
    End Get
  End Property

  Public ReadOnly Property PostBuild() As List(Of String)
    Get
      Return _Postbuild
    End Get
  End Property
End Class
End Namespace
