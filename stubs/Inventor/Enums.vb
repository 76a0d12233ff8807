' Stand-in for Inventor's enums (Inventor can't run here): the members the add-in names, plus one
' where the host needs another value.

Public Enum DocumentTypeEnum
    kDrawingDocumentObject
    kPartDocumentObject
End Enum

Public Enum CommandTypesEnum
    kShapeEditCmdType
    kNonShapeEditCmdType
End Enum

Public Enum LineTypeEnum
    kDefaultLineType
    kContinuousLineType
End Enum

Public Enum ValueTypeEnum
    kStringType
End Enum

Public Enum HorizontalTextAlignmentEnum
    kAlignTextLeft
    kAlignTextRight
End Enum

Public Enum VerticalTextAlignmentEnum
    kAlignTextUpper
    kAlignTextMiddle
    kAlignTextLower
End Enum

Public Enum SelectionTypeEnum
    kOtherSelectionSet
    kDrawingSketchedSymbolSelectionSet
End Enum

Public Enum SelectionDeviceEnum
    kGraphicsWindowSelection
End Enum

Public Enum MouseButtonEnum
    kNoMouseButton
    kLeftMouseButton
End Enum

Public Enum ShiftStateEnum
    kNoShift
End Enum

Public Enum CursorTypeEnum
    kDefaultCursor
    kCrosshairsForSelect
End Enum
