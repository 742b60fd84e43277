Namespace Global.LorroZo.ConstantsAndStructures

    Public Class TELTANOREnumerations

        ''' <summary>
        ''' Whether a form is in view, add, change or delete mode.
        ''' </summary>
        Public Enum DATA_FORM_MODE
            View
            Add
            Change
            Delete
        End Enum

        ''' <summary>
        ''' Where a control's associated caption label stands.
        ''' </summary>
        Public Enum TELTANORCaptionlabelPosition
            QSSclpUnspecified
            Left
            mPosUndefined = QSSclpUnspecified
        End Enum

        ''' <summary>
        ''' What a text box accepts; these values all accept any text.
        ''' </summary>
        Public Enum TELTANORTextSpec
            None
            ANYTHING
            mContentDefault = ANYTHING
        End Enum

        Public Enum TELTANORControlGrowToFitSpecs
            None
            GrowToFit_None = None
        End Enum

    End Class

End Namespace
