' Three-state check value numbered from 1, so zero is not a member.
Namespace Controls

    Public Enum CheckBoxState
        Unchecked = 1
        Checked = 2
        Indeterminate = 3
    End Enum

End Namespace
