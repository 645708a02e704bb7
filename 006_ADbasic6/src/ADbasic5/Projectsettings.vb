' Holds project-level compiler settings plus flags that say which of them the project keeps.
' Nach_dem_Laden copies the kept values into CO after loading, and Vor_dem_Speichern reads the
' current values back from CO before saving. Only the setters of StoreDeviceNo, StoreADwinSystem
' and Description raise EinstellungenGeaendert, and only when the value really changes.
' TiCoProcessor and ModuleAddress turn invalid input into fixed defaults.
Namespace ADbasic5

  Public Class Projectsettings

    Private _OtherFiles As New List(Of String)
    ''' <summary>
    ''' Always returns the same list, so callers add and remove entries in place.
    ''' </summary>
    Public ReadOnly Property OtherFiles As List(Of String)
      Get
        Return _OtherFiles
      End Get
    End Property


#Region "Control settings"

    Private _StoreDeviceNo As Boolean = False
    Public Property StoreDeviceNo() As Boolean
      Get
        Return _StoreDeviceNo
      End Get
      Set(ByVal Value As Boolean)
        ' An unchanged value fires no event, so assigning the same flag twice reports nothing.
        If Value <> _StoreDeviceNo Then
          _StoreDeviceNo = Value
          RaiseEvent EinstellungenGeaendert(Me)
        End If
      End Set
    End Property

    Private _StoreADwinSystem As Boolean = False
    Public Property StoreADwinSystem() As Boolean
      Get
        Return _StoreADwinSystem
      End Get
      Set(ByVal Value As Boolean)
        If _StoreADwinSystem <> Value Then
          _StoreADwinSystem = Value
          RaiseEvent EinstellungenGeaendert(Me)
        End If
      End Set
    End Property
    Private _StoreProcessor As Boolean = False
    Private _Description As String
    Private _ADwinSystem As Integer
    Private _Processor As Integer
    Private _DeviceNo As Short

    Public Property Description() As String
      Get
        Return _Description
      End Get
      Set(ByVal Value As String)
        ' Line endings are normalized first: both "a" CR LF "b" and "a" LF "b" become "a" CR LF
        ' "b", so the comparison below sees no change. Value must not be Nothing, because Replace
        ' is called on it.
        Value = Value.Replace(vbCr, "")
        Dim value2 As String = Value.Replace(vbLf, vbCrLf)
        If _Description <> value2 Then
          _Description = value2
          RaiseEvent EinstellungenGeaendert(Me)
        End If
      End Set
    End Property


#End Region

#Region "Control settings"
    'TiCo Program file

    Private _TiCoProcessor As String
    Public Property TiCoProcessor As String
      Get
        Return _TiCoProcessor
      End Get
      Set(ByVal value As String)
        ' Any other text, e.g. "TiCo3", is stored as "TiCo1".
        If value = "TiCo1" Or value = "TiCo2" Then
          _TiCoProcessor = value
        Else
          _TiCoProcessor = "TiCo1"
        End If
      End Set
    End Property

    Private _ModuleAddress As Integer
    Public Property ModuleAddress As Integer
      Get
        Return _ModuleAddress
      End Get
      Set(ByVal value As Integer)
        ' Valid addresses are 1 to 15, so 0 or 16 is stored as 1.
        If value < 1 Or value > 15 Then value = 1
        _ModuleAddress = value
      End Set
    End Property

    Private _StoreTiCoProcessor As Boolean = False
    Public Property StoreTiCoProcessor() As Boolean
      Get
        Return _StoreTiCoProcessor
      End Get
      Set(ByVal value As Boolean)
        ' Unlike the flags above, this setter raises no event.
        _StoreTiCoProcessor = value
      End Set
    End Property

    Private _StoreModuleAddress As Boolean = False
    Public Property StoreModuleAddress() As Boolean
      Get
        Return _StoreModuleAddress
      End Get
      Set(ByVal value As Boolean)
        _StoreModuleAddress = value
      End Set
    End Property

#End Region

    Public Property Processor() As Integer
      Get
        Return _Processor
      End Get
      Set(ByVal Value As Integer)
        _Processor = Value
      End Set
    End Property

    Public Property ADwinSystem() As Integer
      Get
        Return _ADwinSystem
      End Get
      Set(ByVal Value As Integer)
        _ADwinSystem = Value
      End Set
    End Property

    Public Property DeviceNo() As Short
      Get
        Return _DeviceNo
      End Get
      Set(ByVal Value As Short)
        _DeviceNo = Value
      End Set
    End Property

    ''' <summary>
    ''' Device number and system/processor are applied only when their flags are set, and
    ''' Check_Settings runs once if either was. It runs before the TiCo processor and module address
    ''' are set.
    ''' </summary>
    Public Sub Nach_dem_Laden(ByVal CO As FCompilerOptions, ByVal FH As FHauptform)
      Dim Check_noetig As Boolean = False
      If _StoreDeviceNo Then
        CO.shtDeviceNo = _DeviceNo
        Check_noetig = True
      End If

      If _StoreADwinSystem Then
        CO.intADwinSystem = _ADwinSystem
        CO.intProcessor = _Processor
        Check_noetig = True
      End If

      If Check_noetig Then CO.Check_Settings()

      If _StoreTiCoProcessor Then
        CO.ComboBoxTiCo.Text = _TiCoProcessor
      End If

      If _StoreModuleAddress Then
        CO.intModulAddress = _ModuleAddress
      End If

    End Sub

    ''' <summary>
    ''' All values are copied whatever the Store flags say, because the flags matter only on load.
    ''' The TiCo values pass through their setters and are clamped there.
    ''' </summary>
    Public Sub Vor_dem_Speichern(ByVal CO As FCompilerOptions, ByVal FH As FHauptform)
      _DeviceNo = CO.shtDeviceNo
      _ADwinSystem = CO.intADwinSystem
      _Processor = CO.intProcessor

      TiCoProcessor = CO.ComboBoxTiCo.Text
      ModuleAddress = CO.intModulAddress
    End Sub

    Public Event EinstellungenGeaendert(ByVal sender As Object)
  End Class
End Namespace
