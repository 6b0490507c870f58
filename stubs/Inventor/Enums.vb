' Part of the in-memory stand-in for the Inventor API (see Application.vb): the enums the add-in uses.

Namespace Inventor

    Public Enum DocumentTypeEnum
        kUnknownDocumentObject = 12289
        kPartDocumentObject = 12290
        kDrawingDocumentObject = 12292
    End Enum

    Public Enum SystemOfMeasureEnum
        kDefaultSystemOfMeasure
    End Enum

    Public Enum DraftingStandardEnum
        kDefault_DraftingStandard
    End Enum

    Public Enum CommandTypesEnum
        kQueryOnlyCmdType
    End Enum

    Public Enum ButtonDisplayEnum
        kDisplayTextInLearningMode
    End Enum

    Public Enum ValueTypeEnum
        kStringType
    End Enum

    ''' <summary>
    ''' Members here without a given value count up from 0, while Inventor gives its enum members
    ''' their own fixed numbers, so only the names match the real API.
    ''' </summary>
    Public Enum PartFeatureOperationEnum
        kJoinOperation
        kCutOperation
    End Enum

    Public Enum PartFeatureExtentDirectionEnum
        kPositiveExtentDirection
        kNegativeExtentDirection
    End Enum

    Public Enum PatternComputeTypeEnum
        kIdenticalCompute = 47361
    End Enum

    Public Enum SweepProfileScalingEnum
        kNoProfileScaling
    End Enum

    Public Enum SplineFitMethodEnum
        kSweetSplineFit
        kACADSplineFit
    End Enum

    Public Enum DimensionOrientationEnum
        kHorizontalDim
    End Enum

    Public Enum SurfaceTypeEnum
        kPlaneSurface
    End Enum

    Public Enum CurveTypeEnum
        kCircleCurve
    End Enum

    Public Enum HeadingPlacementEnum
        kHeadingAtTop
        kNoHeading
    End Enum

    Public Enum HorizontalTextAlignmentEnum
        kAlignTextLeft
        kAlignTextCenter
        kAlignTextRight
    End Enum

    Public Enum ViewOrientationTypeEnum
        kIsoTopLeftViewOrientation
    End Enum

    Public Enum MouseButtonEnum
        kLeftMouseButton
    End Enum

    Public Enum ShiftStateEnum
        kNone = 0
    End Enum

End Namespace
