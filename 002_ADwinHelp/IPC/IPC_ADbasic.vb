Namespace IPC_ADbasic

    ''' <summary>
    ''' The IDE's remoting object. ADbasic6.exe marshals it at
    ''' "ipc://IPC_ADwin_Compiler&lt;ID&gt;/ADwinHelp_to_Compiler"; the help viewer calls it through a
    ''' proxy to open an example in a new editor and to check that the IDE still runs.
    ''' </summary>
    Public Class IPC_ADBasic
        Inherits MarshalByRefObject

        Public Event Open_example_Event(ByVal Text As String, ByVal Parameter As String)

        Public ReadOnly Property Version() As String
            Get
                Return GetType(IPC_ADBasic).Assembly.GetName.Version.ToString
            End Get
        End Property

        Public Sub Open_Example(ByVal Text As String, ByVal Parameter As String)
            RaiseEvent Open_example_Event(Text, Parameter)
        End Sub

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

    Public Class ClassIPCADBasic
        ''' <summary>
        ''' Help context IDs of the IDE's windows that are asked for by name.
        ''' </summary>
        Public Enum eHilfebefehl
            FindResults = 131289
        End Enum
    End Class

End Namespace
