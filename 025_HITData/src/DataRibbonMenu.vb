' Ribbon menu type that adds nothing, so all behavior comes from BaselineRibbonMenu.
Imports HIT.Contract
Class DataRibbonMenu
    Inherits BaselineRibbonMenu

End Class
