Namespace IPC_ADwinHelp

    ''' <summary>
    ''' The help viewer's remoting object. ADwinHelp.exe marshals it at
    ''' "ipc://IPC_ADwin_Help&lt;ID&gt;/Compiler_to_ADwinHelp"; the IDE calls it through a proxy.
    ''' Each call runs in the viewer process and is handed on to the viewer by an event.
    ''' </summary>
    Public Class IPC_ADwinHelp
        Inherits MarshalByRefObject

        Public Enum eADwinCompiler
            ADbasic
            ADbasic6
            TiCobasic
        End Enum

        Public Enum eADwinSystem
            GoldI
            GoldII
            GoldIII
            ProI
            ProII
            L16
            Katze
            X1
        End Enum

        ''' <summary>
        ''' The viewer's left tabs. The IDE asks for Index, the viewer selects its second tab under
        ''' the name Befehle: both are the same tab.
        ''' </summary>
        Public Enum eReiter
            Inhalt = 0
            Index = 1
            Befehle = Index
        End Enum

        ''' <summary>
        ''' One way to find a help page: by context ID, by page file or by keyword. The viewer tries
        ''' an array of them in order and stops at the first that is found.
        ''' </summary>
        <Serializable()> Public Class cAufr
            Public Enum etyp
                ID
                Seite
                Name
                ' The names the IDE's versions use for the same kinds.
                S = Name
                KeyLink = Name
                Web = Seite
            End Enum

            Public Typ As etyp
            Public ID As Integer
            Public Text As String = ""

            Public Sub New(ByVal ID As Integer)
                Me.Typ = etyp.ID
                Me.ID = ID
            End Sub

            Public Sub New(ByVal Typ As etyp, ByVal Text As String)
                Me.Typ = Typ
                Me.Text = Text
            End Sub
        End Class

        Public Event Hilfe_Aufrufen_Event(ByVal ADwinCompiler As eADwinCompiler, ByVal ADwinSystem As eADwinSystem, ByVal Datei As String, ByVal Aufrufe() As cAufr)
        Public Event Hilfe_Reiter_aktivieren_Event(ByVal Datei As String, ByVal Reiter As eReiter)
        Public Event InfoDatei_Erzeugen_Event(ByVal Datei As String)
        Public Event Hilfe_beenden_Event()

        ''' <summary>
        ''' Read first by every caller: it is the test whether the other side is listening.
        ''' </summary>
        Public ReadOnly Property Version() As String
            Get
                Return GetType(IPC_ADwinHelp).Assembly.GetName.Version.ToString
            End Get
        End Property

        Public Sub Hilfe_Aufrufen(ByVal ADwinCompiler As eADwinCompiler, ByVal ADwinSystem As eADwinSystem, ByVal Datei As String, ByVal Aufrufe() As cAufr)
            RaiseEvent Hilfe_Aufrufen_Event(ADwinCompiler, ADwinSystem, Datei, Aufrufe)
        End Sub

        Public Sub Hilfe_Reiter_aktivieren(ByVal Datei As String, ByVal Reiter As eReiter)
            RaiseEvent Hilfe_Reiter_aktivieren_Event(Datei, Reiter)
        End Sub

        Public Sub InfoDatei_Erzeugen(ByVal Datei As String)
            RaiseEvent InfoDatei_Erzeugen_Event(Datei)
        End Sub

        Public Sub Hilfe_beenden()
            RaiseEvent Hilfe_beenden_Event()
        End Sub

        ''' <summary>
        ''' The object lives as long as its process: the lease never ends.
        ''' </summary>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

End Namespace
