' Stand-in for Office's command bar types (Microsoft.Office.Core), which PowerPoint hands the add-in.
' There is no Office here: only the members the add-in calls. Bars and controls are found by a 1-based
' index or by name (a bar's Name, a control's Caption); one that is not there throws.
Namespace Microsoft.Office.Core
    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoTriState
        msoTrue = -1
    End Enum

    Friend Module Lookup
        Function Find(Of T)(ByVal items As List(Of T), ByVal Index As Object, ByVal name As Func(Of T, String)) As T
            If TypeOf Index Is String Then Return items.First(Function(item) name(item) = CStr(Index))
            Return items(CInt(Index) - 1)
        End Function
    End Module

    Public Class CommandBars
        Private ReadOnly bars As New List(Of CommandBar)

        Friend Sub New(ByVal ParamArray names As String())
            For Each name In names
                bars.Add(New CommandBar With {.Name = name})
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                Return Find(bars, Index, Function(bar) bar.Name)
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public Property Name As String
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Friend ReadOnly items As New List(Of CommandBarControl)

        ''' <summary>Adds a button; Before is the 1-based place it takes, else it goes last.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim control As New CommandBarButton With {.parent = Me}
            items.Insert(If(Before Is Nothing, items.Count, CInt(Before) - 1), control)
            Return control
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                Return Find(items, Index, Function(control) control.Caption)
            End Get
        End Property
    End Class

    Public MustInherit Class CommandBarControl
        Friend parent As CommandBarControls
        Public Property Caption As String
        Public Property Visible As Boolean
        Public Property Parameter As String
        Public Property Tag As String

        Public Sub Delete()
            parent.items.Remove(Me)
        End Sub

        Public MustOverride Sub Execute()
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property FaceId As Integer
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ''' <summary>Clicks the button, as a user's click does.</summary>
        Public Overrides Sub Execute()
            RaiseEvent Click(Me, False)
        End Sub
    End Class
End Namespace
