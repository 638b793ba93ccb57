' Declares the per-product printing contract. ISpecificPrinting exposes the page frame, the
' HitPosition being printed and a TabStop value. It also has one drawing method per report
' section, each taking a Graphics and a page number in the same shape as IPrintingSubject.Draw.
Imports SellaVia
Imports HIT.Project

Public Interface ISpecificPrinting
    Property PageFrame As PageFrame
    Property Position As HitPosition
    Property TabStop As Integer
    Sub PrintLoads(g As Graphics, Page As Integer)
    Sub PrintLoadsHit2(g As Graphics, Page As Integer)
    Sub PrintLoadCases(g As Graphics, Page As Integer)
    Sub PrintLoadCaseCombinations(g As Graphics, Page As Integer)
    Sub PrintBuildingPhysics(g As Graphics, Page As Integer)
    Sub PrintBuildingSiteReinforcement(g As Graphics, Page As Integer)
    Sub PrintPreCamper(g As Graphics, Page As Integer)
    Sub PrintSecondLoadCapacity(g As Graphics, Page As Integer)
    Sub PrintAdditionalHints(g As Graphics, Page As Integer)
    ''' <summary>
    ''' Unlike the section members, this returns text for a load case number instead of drawing.
    ''' </summary>
    Function GetLoadCaseFormula(loadCase As Integer) As String
    Sub PrintFireProtection(g As Graphics, Page As Integer)
    Sub PrintQualityMarks(g As Graphics, Page As Integer)
End Interface
