Imports Xunit

''' <summary>
''' The property and performance tests start from an instance with the stand-in set up and one
''' refrigerant loaded.
''' </summary>
Friend Module Setup

    Function Loaded(ByVal refr As String) As clsPerfdll
        Dim perf As New clsPerfdll()
        Assert.True(perf.InitializeRefProps())
        perf.SetRefrigerant(refr)
        Return perf
    End Function

End Module
