' Holds four enums: point allocation rules, question kinds, and the item and node kinds of a
' document tree. Each begins with None at 0.
Namespace Prometheus
Public Enum ConfigurationPointAllocationRuleType
    None
    Always
    Preferred
    Any
End Enum

Public Enum QuestionTypes
    None
    TextBox
    ListBox
    CheckBox
    Numeric
    Label
    Variable
    [Call]
    Actions
    WaitFor
End Enum

Public Enum VeltaLiaPrometheusDocumentTreeListItemType
    None
    Bullet
    Number
End Enum

Public Enum VeltaLiaPrometheusDocumentTreeNodeType
    None
    Root
    Paragraph
    Condition
    Expression
    Table
End Enum
End Namespace
