Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Calculation
Imports FentaVan.Calculation

''' <summary>
''' FEM-Generator für "Case5" nach DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, ÖNorm01, BEL, SIA 162, SIA 262, SIA 262 HIT2, BS, BEL HIT2,
''' BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2
''' </summary>
''' <remarks></remarks>
<FemGeneration(1, "Case5", "DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, ÖNorm01, BEL, SIA 162, SIA 262, SIA 262 HIT2, BS, BEL HIT2, BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2")> _
Public Class Case5GenGP
    Inherits Case5GenDIN


    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <inheritdoc/>
    Public Overrides Sub CombiGen()
        ' gl supplies the factor g for permanent load and p for variable load, used both in
        ' the terms and in the text.
        Dim gl As PartialSafetyFactor_gp = Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)()

        '1. FEM-Lastkombinationen generieren

        'Nur ständige und veränderliche Last
        Dim combiGPD As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination()
        ' Both rules are added to this one instance.
        Dim FlBearingList As FemBearingList = FemBearingList.GetInstance()

        'Lastkombination aus DifE5 und allen Krafteinleitungen generieren und zur fbl.CombinationRules hinzufügen
        Dim combination As String = String.Empty
        'Kombination NG (Nutzlast/Grenzzustand)
        If Me.FEM.maxLF = 2 Then 'Krafteinleitung Verschiebung und veränderliche Last (= maxLF)
            ' Both branches name L2, so the text assumes maxLF is at least 2. For example,
            ' maxLF 4 gives "{0}*L1+{1}*(L2?L3?L4)".
            combination = "{0}*L1?{1}*L2"
        Else
            combination = "{0}*L1+{1}*(L2"
            For lF As Integer = 3 To Me.FEM.maxLF
                combination &= "?L" & lF.ToString()
            Next lF
            combination &= ")"
        End If

        Dim gp As ILoadCombination = New FentaVan.Calculation.LoadCombination()
        'ständige Last, LC1
        gp.SubLoadCaseTerms.Add(gp.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, gl.g))
        'veränderliche Last, LC2 (Verschiebung nicht nötig)
        For lf As Integer = 2 To Me.FEM.maxLF
            gp.SubLoadCaseTerms.Add(gp.CreateNewLoadCaseTerm(lf, ELoadCaseType.Variable, gl.p))
        Next
        ' Placeholders {0} and {1} get the same factors as the terms, so the text and the
        ' terms stay in step.
        combiGPD = New LoadCombinationObjectTree(String.Format(combination, gl.g.ToString(nf), gl.p.ToString(nf)), gp)
        'FEM-Lastkombinations-Liste aus den generierten Lastfällen aktualisieren und zur fbl.CombinationRules hinzufügen
        FlBearingList.CombinationRules.Add(combiGPD)

        ' This second rule fixes the permanent factor at 1.0 in both the terms and the text,
        ' while the variable factor stays gl.p.
        gp = New FentaVan.Calculation.LoadCombination()
        'ständige Last, LC1
        gp.SubLoadCaseTerms.Add(gp.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        'veränderliche Last, LC2 (Verschiebung nicht nötig)
        For lf As Integer = 2 To Me.FEM.maxLF
            gp.SubLoadCaseTerms.Add(gp.CreateNewLoadCaseTerm(lf, ELoadCaseType.Variable, gl.p))
        Next
        combiGPD = New LoadCombinationObjectTree(String.Format(combination, 1.0.ToString(nf), gl.p.ToString(nf)), gp)
        'FEM-Lastkombinations-Liste aus den generierten Lastfällen aktualisieren und zur fbl.CombinationRules hinzufügen
        FlBearingList.CombinationRules.Add(combiGPD)

    End Sub

End Class
