Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports SellaVia.Common

''' <summary>045's factor checks (40110 to 40220) on new positions, as the view controller hands them to the validation.</summary>
<Collection("HitData")>
Public Class SafetyFactorValidationTests

    Private ReadOnly m_codes As HITDesignCode
    Private ReadOnly m_viewController As IViewController
    Private ReadOnly m_validating As IValidatingController

    Public Sub New()
        ' The database directory is set to the test output folder before any singleton is fetched,
        ' so the services read their data from there; enabling the view controller makes each
        ' Model assignment reach the validation.
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        m_codes = DirectCast(ApplicationServices.getSingletonService(Of IDesignCodeService)(), HITDesignCode)
        m_viewController = ApplicationServices.getSingletonService(Of IViewController)()
        m_viewController.Enabled = True
        m_validating = ApplicationServices.getSingletonService(Of IValidatingController)()
    End Sub

    ''' <summary>A new position of the code and case, as the input window starts it, shown in the view controller.</summary>
    Private Function Show(codeID As String, geometryCase As String) As HitPosition
        ' The code is made current before the position is built, and both concrete grades take the
        ' first entry of that code's concrete list, as a fresh input would.
        Dim code = DirectCast(m_codes.GetCode(codeID), DesignCode)
        m_codes.SetCodeAsString(codeID)
        Dim position As New HitPosition With {.Text = "F1"}
        position.GeneralStatements.DesignCode = codeID
        position.Geometry.GeometryCase = geometryCase
        position.GeneralStatements.Concrete = code.Concrete(0)
        position.GeneralStatements.ConcreteSlab = code.Concrete(0)
        ' Assigning Model is what runs the validation of the new position, so FactorMessages
        ' afterwards sees its result.
        m_viewController.Model = position
        Return position
    End Function

    Private Function FactorMessages() As IEnumerable(Of IValidatingMessage)
        ' Only IDs 40110 to 40220 inclusive are kept, and ToList takes a snapshot; CInt throws on
        ' an ID that is not numeric.
        Return m_validating.MessageList.Where(Function(m) CInt(m.ID) >= 40110 AndAlso CInt(m.ID) <= 40220).ToList()
    End Function

    <Fact>
    Public Sub NewPositionOfEveryCodeAndCaseHasItsDefaultFactorsInRange()
        Dim found As New List(Of String)
        For Each code As DesignCode In m_codes.AvailableCodes
            For Each geometryCase In code.GeometryCases
                Show(code.ID, geometryCase)
                ' Each hit is collected as readable text over all codes and cases, so one failing
                ' run lists every out-of-range factor instead of stopping at the first.
                found.AddRange(FactorMessages().Select(Function(m) $"{code.ID} {geometryCase} {m.ID}: {m.Text}"))
            Next
        Next
        Assert.Empty(found)
    End Sub

    <Fact>
    Public Sub NLHIT2CurrentFactorIsCheckedAgainWhenItChanges()
        Dim factors = DirectCast(Show("NL HIT2", "Case2").Loads.GetComponent(Of PartialSafetyFactor_NLHIT2)(), PartialSafetyFactor_NLHIT2)

        ' Changing mf alone must revalidate: 3 yields exactly one factor message, 40140, quoting
        ' the value; SingleOrDefault throws if two appear, and message?.ID gives Nothing when none
        ' does, so the assert fails plainly.
        factors.mf = 3
        Dim message = FactorMessages().SingleOrDefault()
        Assert.Equal("40140", message?.ID)
        Assert.Contains(" 3 ", message.Text)

        ' Setting mf back to 1 must clear the message again.
        factors.mf = 1
        Assert.Empty(FactorMessages())
    End Sub
End Class
