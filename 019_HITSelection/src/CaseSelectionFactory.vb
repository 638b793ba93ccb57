' Picks the case-specific selection controller for the position shown in the view.
' GetCaseSelection reads the HitPosition model from the IViewController in the service provider
' and switches on its geometry case string. It builds the matching selection object with the same
' provider only when IsHIT2DesginCode accepts the position's design code. Every other combination
' yields Nothing, so callers must handle a missing controller.
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Extensions


Public Class CaseSelectionFactory
    Implements ICaseSelectionFactory

    Public Function GetCaseSelection(ByVal serviceContainer As IServiceProvider) As ICaseSelection Implements ICaseSelectionFactory.GetCaseSelection
        Dim m_vCtrl = serviceContainer.GetService(Of IViewController)()
        ' The model is cast without a type check, so the view controller must hold a HitPosition
        ' here; any other model type makes the conversion fail.
        Dim m_HitPosition As HitPosition = CType(m_vCtrl.Model, HitPosition)
        Dim selectionCtrl As ICaseSelection = Nothing
        ' Matching is an exact string comparison. A geometry case outside the eight listed values,
        ' for example "Case7", falls through and leaves selectionCtrl as Nothing.
        Select Case m_HitPosition.Geometry.GeometryCase
            Case "Case1_1"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case1_1HIT2Selection(serviceContainer)
                End If
            Case "Case1_2"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case1_2HIT2Selection(serviceContainer)
                End If
            Case "Case1_3"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case1_3HITSCSelection(serviceContainer)
                End If
            Case "Case2"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case2HIT2Selection(serviceContainer)
                End If
            Case "Case3"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case3HIT2Selection(serviceContainer)
                End If
            Case "Case4"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case4HIT2Selection(serviceContainer)
                End If
            Case "Case5"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case5HIT2Selection(serviceContainer)
                End If
            Case "Case6"
                If IsHIT2DesginCode(m_HitPosition) Then
                    selectionCtrl = New Case6HIT2Selection(serviceContainer)
                End If
        End Select

        ' Nothing when the geometry case is not listed or the design code is not one of the
        ' accepted codes.
        Return selectionCtrl
    End Function

    ''' <summary>
    ''' Returns True only when the design code exactly equals one of fourteen fixed strings. A
    ''' design code missing from this list gets Nothing from GetCaseSelection for every geometry
    ''' case.
    ''' </summary>
    Private Function IsHIT2DesginCode(ByVal Pos As HitPosition) As Boolean
        If Pos.GeneralStatements.DesignCode = "DIN 1045-1 HIT2" _
            Or Pos.GeneralStatements.DesignCode = "SIA 262 HIT2" _
            Or Pos.GeneralStatements.DesignCode = "CZ HIT2" _
            Or Pos.GeneralStatements.DesignCode = "CZ EC2 HIT2" _
            Or Pos.GeneralStatements.DesignCode = "EC2 CZ HIT2" _
            Or Pos.GeneralStatements.DesignCode = "BS HIT2" _
            Or Pos.GeneralStatements.DesignCode = "PL HIT2" _
            Or Pos.GeneralStatements.DesignCode = "A HIT2" _
            Or Pos.GeneralStatements.DesignCode = "NL HIT2" _
            Or Pos.GeneralStatements.DesignCode = "SWE HIT2" _
            Or Pos.GeneralStatements.DesignCode = "SWE EC2 HIT2" _
            Or Pos.GeneralStatements.DesignCode = "ETA HIT2" _
            Or Pos.GeneralStatements.DesignCode = "US HIT2" _
            Or Pos.GeneralStatements.DesignCode = "BEL HIT2" Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
