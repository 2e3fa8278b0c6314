' Wizard pane contract: one Boolean check, ValidaCampos, that each implementer supplies.
Namespace Controls
    Public Interface IWizardPane
        Function ValidaCampos() As Boolean
    End Interface
End Namespace
