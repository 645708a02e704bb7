''' <summary>The device object JalveZa talks to the device through (ADbasic6.ClassADwin), on the device stand-in.</summary>
Public Class GeraetTests

    <Fact>
    Public Sub AlreVia_LiestDenTextEinesStringFelds()
        ' A process that declares Data_5 as a string of 20 characters (as the compiler stand-in
        ' writes its process files).
        Dim prozess As String = Path.Combine(Ordner(), "text.T113")
        File.WriteAllText(prozess, "ADwin stand-in process file" & vbLf & "processor=1011" & vbLf & "process=3" & vbLf & "data=5 8 20" & vbLf)
        Dim text As String = "alt"
        Dim n As Integer
        Run(Sub()
                With Variablen.AlreVia
                    .Boot(Path.Combine(Testordner, "adwin11.btl"), 0)
                    .Load_Process(prozess)
                    .SetData_String(5, "Drehzahl")
                    n = .GetData_String(5, 20, text)
                End With
            End Sub)
        Assert.Equal(8, n)
        Assert.Equal("Drehzahl", text)
    End Sub

End Class
