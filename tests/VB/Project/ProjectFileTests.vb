Imports System.IO
Imports System.Text
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement

''' <summary>The tests of the HitData singleton run one after the other.</summary>
<CollectionDefinition("HitData", DisableParallelization:=True)>
Public Class HitDataCollection
End Class

''' <summary>
''' Joining HitDataCollection keeps these tests from running in parallel with the other HitData
''' tests. All of them share one HitData.GetInstance and its state.
''' </summary>
<Collection("HitData")>
Public Class ProjectFileTests

    ''' <summary>
    ''' This is the shared singleton, so each test first clears it and sets
    ''' SpecificationForNewPosition. Positions, converters and the Changed flag otherwise carry over
    ''' between tests.
    ''' </summary>
    Private ReadOnly mData As HitData = HitData.GetInstance()

    ''' <summary>A position as the input window starts it: design code and geometry case set.</summary>
    Friend Shared Function NewPosition(text As String) As HitPosition
        Dim position As New HitPosition With {.Text = text}
        position.GeneralStatements.DesignCode = "DIN 1045-1 HIT2"
        position.Geometry.GeometryCase = "Case2"
        ' The DirectCast throws if the registered design code service is not HITDesignCode.
        ' Concrete(0) is simply that code's first concrete.
        Dim code = DirectCast(DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IDesignCodeService)(), HITDesignCode).GetCode("DIN 1045-1 HIT2"), DesignCode)
        position.GeneralStatements.Concrete = code.Concrete(0)
        position.GeneralStatements.ConcreteSlab = code.Concrete(0)
        Return position
    End Function

    ''' <summary>
    ''' Each call gives a unique name in the temp folder, and these tests never delete the file.
    ''' </summary>
    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub SavedPositionLoadsBackWithItsInput()
        Dim position = NewPosition("A1")
        position.Geometry.GeometryCase = "Case3"
        position.Count = 3
        position.Comment = "Balkon Nord"
        position.Geometry.GetComponentObject(Of hHitGeometry)().hHIT(Linear.mm) = 220
        position.Bearing.GetComponentObject(Of HitBearingCase3)().BearingSideLength(Linear.mm) = 300
        position.Bearing.GetComponentObject(Of HitBearingCase3)().Piece = BearingPieceType.Multipiece
        ' This is set before Clear, which builds the project's starting position from this
        ' specification.
        StructureComponent.SpecificationForNewPosition = position
        mData.Clear()
        mData.AddElement(position)
        Dim file = TempFile(".hit")
        mData.Save(file)
        ' The document ends with the Movex block of its positions.
        Assert.Matches("<MOVEX>.*<POSITION Text=""A1"".*</MOVEX></DOCUMENT>\s*$", IO.File.ReadAllText(file))
        ' The piece is saved under its first name, not under 034's alias (H).
        Assert.Contains("<Piece value=""Multipiece""", IO.File.ReadAllText(file))

        ' Clearing before Load makes the asserted values come from the file, not from the objects
        ' still in memory.
        mData.Clear()
        mData.Load(file)

        ' Single is filtered by Text because the project also holds the position that Clear made.
        Dim loaded = mData.RootComponent.List.OfType(Of HitPosition)().Single(Function(p) p.Text = "A1")
        Assert.Equal(3, loaded.Count)
        Assert.Equal("Balkon Nord", loaded.Comment)
        Assert.Equal("Case3", loaded.Geometry.GeometryCase)
        Assert.Equal(220, loaded.Geometry.GetComponentObject(Of hHitGeometry)().hHIT(Linear.mm), 3)
        Assert.Equal(300, loaded.Bearing.GetComponentObject(Of HitBearingCase3)().BearingSideLength(Linear.mm), 3)
    End Sub

    <Fact>
    Public Sub OldHitFileIsImportedIntoAPosition()
        ' The services first: loading them registers the converter (018 ViewController) when no test has yet.
        Dim services = CType(HIT.Services.ApplicationServices.GetInstance(), IServiceProvider)
        ' The converter is added only when missing, because Dictionary.Add throws on a key that is
        ' already present.
        If Not mData.FileConverterList.ContainsKey("HIT") Then mData.FileConverterList.Add("HIT", New HitFileXmlConverter(services))
        Dim file = TempFile(".HIT")
        ' The old INI-style format is written with CRLF line ends in ISO-8859-1, so "ü" is stored
        ' as one byte.
        IO.File.WriteAllText(file, String.Join(vbCrLf,
            "HIT V 3.1", "1",
            "[Projekt]", "Projekt_1=Wohnhaus Linde", "ProNr=4711",
            "[Berechnung_1]", "Pos=7", "Bem=Balkon Süd", "AnzPlatten=2", "Norm=10", "Fall=Fall21", "d0=20", "h_HIT=18", "Concrete=C 25/30"), Encoding.GetEncoding("ISO-8859-1"))

        mData.Load(file)

        Assert.Equal("Wohnhaus Linde", mData.Project.BP(0))
        Assert.Equal("4711", mData.Project.PrNr)
        Dim loaded = mData.RootComponent.List.OfType(Of HitPosition)().Single()
        Assert.Equal("7", loaded.Text)
        Assert.Equal(2, loaded.Count)
        Assert.Equal("Balkon Süd", loaded.Comment)
        ' The old code "DIN 1045-1" (Norm=10) is taken over as its HIT2 successor.
        Assert.Equal("DIN 1045-1 HIT2", loaded.GeneralStatements.DesignCode)
        ' Its concrete is looked up among the concretes of that successor.
        Assert.Equal("C25/30", loaded.GeneralStatements.Concrete.Name)
        Assert.Equal("Case2", loaded.Geometry.GeometryCase)
        ' Centimetres in the old file, millimetres in the position.
        Assert.Equal(180, loaded.Geometry.GetComponentObject(Of hHitGeometry)().hHIT(Linear.mm), 3)
    End Sub

    <Fact>
    Public Sub AnOldHitFileWithAnApostropheInTheProjectNameIsImported()
        Dim services = CType(HIT.Services.ApplicationServices.GetInstance(), IServiceProvider)
        If Not mData.FileConverterList.ContainsKey("HIT") Then mData.FileConverterList.Add("HIT", New HitFileXmlConverter(services))
        Dim file = TempFile(".HIT")
        IO.File.WriteAllText(file, String.Join(vbCrLf,
            "HIT V 3.1", "1", "[Projekt]", "Projekt_1=Haus O'Neill", "[Berechnung_1]", "Pos=7", "Norm=10", "Fall=Fall21"), Encoding.GetEncoding("ISO-8859-1"))

        mData.Load(file)

        ' The apostrophe in the project name must come through the import unchanged.
        Assert.Equal("Haus O'Neill", mData.Project.BP(0))
        Assert.Equal("7", mData.RootComponent.List.OfType(Of HitPosition)().Single().Text)
    End Sub

    <Fact>
    Public Sub APositionWithAnUnnamedTransportAnchorIsSavedAndLoaded()
        Dim position = NewPosition("T1")
        ' A part with a Nothing name must survive saving and loading, so the count after Load
        ' stays 1.
        position.SpecialElements.TransportAnchors.XTransportAnchorParts.Add(New TransportAnchorPart With {.Name = Nothing})
        StructureComponent.SpecificationForNewPosition = position
        mData.Clear()
        mData.AddElement(position)
        Dim file = TempFile(".hit")
        mData.Save(file)
        mData.Clear()
        mData.Load(file)

        Dim loaded = mData.RootComponent.List.OfType(Of HitPosition)().Single(Function(p) p.Text = "T1")
        Assert.Equal(1, loaded.SpecialElements.TransportAnchors.XTransportAnchorParts.Count)
    End Sub

    <Fact>
    Public Sub ChangedAfterAnInputChangeButNotAfterSaving()
        StructureComponent.SpecificationForNewPosition = NewPosition("1")
        mData.Clear()
        ' The flag is reset first, so the later True can only come from the Count change.
        mData.Changed = False
        Assert.False(mData.Changed)

        DirectCast(mData.RootComponent.List(0), HitPosition).Count = 5
        Assert.True(mData.Changed)

        mData.Save(TempFile(".hit"))
        ' Saving resets Changed even though the file name is new.
        Assert.False(mData.Changed)
    End Sub

End Class
