''' <summary>
''' Builds a six-level lookup tree of explanation texts from a semicolon-separated resource embedded
''' in the assembly. Load reads each data row of eight fields and walks down GV_Node, AV_Node,
''' Lactobacillus_Node, Bacteria_Node, KC1_Node and KC2_Node, matching each level's Condition
''' against the row's field at that depth. At the first level with no match it adds a new node, and
''' that node's constructor builds the whole remaining chain from the leftover fields, so each new
''' node arrives with exactly one child path down to a KC2_Node leaf. Only KC2_Node holds the two
''' explanation strings, and a row whose six conditions all match an existing path overwrites that
''' leaf's explanations.
''' </summary>
Public Class ResultsTree
    ''' <summary>
    ''' Starts as an empty list so a tree made with New is usable, but Load replaces it with a fresh
    ''' list anyway.
    ''' </summary>
    Private _GV_Nodes As List(Of GV_Node) = New List(Of GV_Node)
    Public Property GV_Nodes As List(Of GV_Node)
        Get
            Return _GV_Nodes
        End Get
        Set(value As List(Of GV_Node))
            _GV_Nodes = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the resource cannot be found, otherwise a tree that may be empty; an
    ''' exception while reading propagates and skips the Close call.
    ''' </summary>
    Public Shared Function Load() As ResultsTree
        Dim resultsTree As ResultsTree = Nothing
        ' The name must match the embedded resource's manifest name exactly; otherwise
        ' GetManifestResourceStream returns Nothing and Load returns Nothing instead of throwing.
        Dim stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Calculator.explanation.csv")
        If stream IsNot Nothing Then
            Dim line As String
            Dim itemArray As String()
            ' The data is decoded as Windows code page 1251, so the resource must be saved in that
            ' encoding; text saved in another encoding yields garbled conditions that then fail to
            ' match.
            Dim sr As IO.StreamReader = New IO.StreamReader(stream, System.Text.Encoding.GetEncoding(1251))
            ' Discards the first line as a header row, so data must start on the second line.
            sr.ReadLine()
            resultsTree = New ResultsTree
            resultsTree.GV_Nodes = New List(Of GV_Node)()
            While Not sr.EndOfStream
                line = sr.ReadLine
                If (Not String.IsNullOrEmpty(line)) Then
                    ' Splitting takes no account of quoting, so a semicolon inside an explanation,
                    ' or a trailing semicolon, changes the field count and the row is dropped by
                    ' the next check.
                    itemArray = line.Split({";"c})
                    ' Rows with any other field count are skipped silently; for "A;B;C;D;E;F;x;y",
                    ' indices 0 to 5 are the level conditions and 6 and 7 are the two
                    ' explanations.
                    If (itemArray.Length = 8) Then
                        ' Each level follows the same pattern: search the current children for a
                        ' Condition equal to this row's field, descend on the first match and stop
                        ' searching, or add a new child after the loop. Because of this, Load
                        ' never creates two siblings with the same Condition. Equals is an
                        ' ordinal, case-sensitive comparison, so "a" and "A" become separate
                        ' branches.
                        Dim isGV_Founded As Boolean = False
                        For Each gvNode In resultsTree.GV_Nodes
                            If gvNode.Condition.Equals(itemArray(0)) Then
                                Dim isAV_Founded As Boolean = False
                                For Each avNode In gvNode.AV_Nodes
                                    If avNode.Condition.Equals(itemArray(1)) Then
                                        Dim isLb_Founded As Boolean = False
                                        For Each lbNode In avNode.Lactobacillus_Nodes
                                            If lbNode.Condition.Equals(itemArray(2)) Then
                                                Dim isBct_Founded As Boolean = False
                                                For Each bctNode In lbNode.Bacteria_Nodes
                                                    If bctNode.Condition.Equals(itemArray(3)) Then
                                                        Dim isKC1_Founded As Boolean = False
                                                        For Each kc1Node In bctNode.KC1_Nodes
                                                            If kc1Node.Condition.Equals(itemArray(4)) Then
                                                                Dim isKC2_Founded As Boolean = False
                                                                For Each kc2Node In kc1Node.KC2_Nodes
                                                                    ' A full path match means a repeated key, so the
                                                                    ' later row's explanations replace the earlier ones:
                                                                    ' the last row in the file wins.
                                                                    If kc2Node.Condition.Equals(itemArray(5)) Then
                                                                        kc2Node.Explanation1 = itemArray(6)
                                                                        kc2Node.Explanation2 = itemArray(7)
                                                                        isKC2_Founded = True
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                ' The path matched down to KC1, so only a new leaf
                                                                ' is needed; for example, after "A;B;C;D;E;F;x;y",
                                                                ' the row "A;B;C;D;E;G;z;w" adds a KC2_Node "G"
                                                                ' beside "F" under KC1 "E".
                                                                If Not isKC2_Founded Then
                                                                    kc1Node.KC2_Nodes.Add(New KC2_Node(itemArray(5), itemArray(6), itemArray(7)))
                                                                End If
                                                                isKC1_Founded = True
                                                                Exit For
                                                            End If
                                                        Next
                                                        If Not isKC1_Founded Then
                                                            ' The new KC1_Node constructor also creates its
                                                            ' single KC2 child from fields 5 to 7, which is why
                                                            ' all remaining fields are passed down.
                                                            bctNode.KC1_Nodes.Add(New KC1_Node(itemArray(4), itemArray(5), itemArray(6), itemArray(7)))
                                                        End If
                                                        isBct_Founded = True
                                                        Exit For
                                                    End If
                                                Next
                                                If Not isBct_Founded Then
                                                    ' The chain from Bacteria down to the leaf is built
                                                    ' in one step from fields 3 to 7.
                                                    lbNode.Bacteria_Nodes.Add(New Bacteria_Node(itemArray(3), itemArray(4), itemArray(5), itemArray(6), itemArray(7)))
                                                End If
                                                isLb_Founded = True
                                                Exit For
                                            End If
                                        Next
                                        If Not isLb_Founded Then
                                            ' The chain from Lactobacillus down to the leaf is
                                            ' built in one step from fields 2 to 7.
                                            avNode.Lactobacillus_Nodes.Add(New Lactobacillus_Node(itemArray(2), itemArray(3), itemArray(4), itemArray(5), itemArray(6), itemArray(7)))
                                        End If
                                        isAV_Founded = True
                                        Exit For
                                    End If
                                Next
                                If Not isAV_Founded Then
                                    ' For example, the row "A;H;C;D;E;F;x;y" arriving after
                                    ' "A;B;..." adds AV "H" with its own full chain under GV "A".
                                    gvNode.AV_Nodes.Add(New AV_Node(itemArray(1), itemArray(2), itemArray(3), itemArray(4), itemArray(5), itemArray(6), itemArray(7)))
                                End If
                                isGV_Founded = True
                                Exit For
                            End If
                        Next
                        If Not isGV_Founded Then
                            ' No top-level match, so the entire eight-field row becomes a new
                            ' branch.
                            resultsTree.GV_Nodes.Add(New GV_Node(itemArray(0), itemArray(1), itemArray(2), itemArray(3), itemArray(4), itemArray(5), itemArray(6), itemArray(7)))
                        End If
                    End If
                End If
            End While
            ' Closing the reader also closes the resource stream; this happens only when the whole
            ' loop finishes.
            sr.Close()
        End If
        Return resultsTree
    End Function
End Class

''' <summary>
''' Top level of the tree; the node's Condition is compared against field 0 of each row.
''' </summary>
Public Class GV_Node
    Private _condition As String
    Private _AV_Nodes As List(Of AV_Node) = New List(Of AV_Node)

    ''' <summary>
    ''' condition1 belongs to this node, and the rest describe the single path created beneath it,
    ''' one level per argument.
    ''' </summary>
    Public Sub New(condition1 As String, condition2 As String, condition3 As String, condition4 As String, condition5 As String, condition6 As String, explanation1 As String, explanation2 As String)
        _condition = condition1
        ' Field initializers run before the constructor body, so the list behind AV_Nodes already
        ' exists here.
        AV_Nodes.Add(New AV_Node(condition2, condition3, condition4, condition5, condition6, explanation1, explanation2))
    End Sub

    Public Property AV_Nodes As List(Of AV_Node)
        Get
            Return _AV_Nodes
        End Get
        Set(value As List(Of AV_Node))
            _AV_Nodes = value
        End Set
    End Property
    ''' <summary>
    ''' Load uses this value as the lookup key, so changing it after loading redirects which rows
    ''' merge into this branch.
    ''' </summary>
    Public Property Condition As String
        Get
            Return _condition
        End Get
        Set(value As String)
            _condition = value
        End Set
    End Property
End Class

''' <summary>
''' Second level, matched against field 1 of each row.
''' </summary>
Public Class AV_Node
    Private _condition As String
    Private _Lactobacillus_Nodes As List(Of Lactobacillus_Node) = New List(Of Lactobacillus_Node)

    ''' <summary>
    ''' condition1 is this node's key, and the remaining arguments go to the one Lactobacillus_Node
    ''' created below it.
    ''' </summary>
    Public Sub New(condition1 As String, condition2 As String, condition3 As String, condition4 As String, condition5 As String, explanation1 As String, explanation2 As String)
        _condition = condition1
        _Lactobacillus_Nodes.Add(New Lactobacillus_Node(condition2, condition3, condition4, condition5, explanation1, explanation2))
    End Sub

    Public Property Lactobacillus_Nodes As List(Of Lactobacillus_Node)
        Get
            Return _Lactobacillus_Nodes
        End Get
        Set(value As List(Of Lactobacillus_Node))
            _Lactobacillus_Nodes = value
        End Set
    End Property
    Public Property Condition As String
        Get
            Return _condition
        End Get
        Set(value As String)
            _condition = value
        End Set
    End Property
End Class

''' <summary>
''' Third level, matched against field 2 of each row.
''' </summary>
Public Class Lactobacillus_Node
    Private _condition As String
    Private _Bacteria_Nodes As List(Of Bacteria_Node) = New List(Of Bacteria_Node)

    ''' <summary>
    ''' Passes conditions 2 to 4 and both explanations down to a single new Bacteria_Node.
    ''' </summary>
    Public Sub New(condition1 As String, condition2 As String, condition3 As String, condition4 As String, explanation1 As String, explanation2 As String)
        _condition = condition1
        _Bacteria_Nodes.Add(New Bacteria_Node(condition2, condition3, condition4, explanation1, explanation2))
    End Sub

    Public Property Bacteria_Nodes As List(Of Bacteria_Node)
        Get
            Return _Bacteria_Nodes
        End Get
        Set(value As List(Of Bacteria_Node))
            _Bacteria_Nodes = value
        End Set
    End Property
    Public Property Condition As String
        Get
            Return _condition
        End Get
        Set(value As String)
            _condition = value
        End Set
    End Property
End Class

''' <summary>
''' Fourth level, matched against field 3 of each row.
''' </summary>
Public Class Bacteria_Node
    Private _condition As String
    Private _KC1_Nodes As List(Of KC1_Node) = New List(Of KC1_Node)

    ''' <summary>
    ''' Creates one KC1_Node child, which in turn creates the leaf.
    ''' </summary>
    Public Sub New(condition1 As String, condition2 As String, condition3 As String, explanation1 As String, explanation2 As String)
        _condition = condition1
        _KC1_Nodes.Add(New KC1_Node(condition2, condition3, explanation1, explanation2))
    End Sub

    Public Property KC1_Nodes As List(Of KC1_Node)
        Get
            Return _KC1_Nodes
        End Get
        Set(value As List(Of KC1_Node))
            _KC1_Nodes = value
        End Set
    End Property

    Public Property Condition As String
        Get
            Return _condition
        End Get
        Set(value As String)
            _condition = value
        End Set
    End Property
End Class

''' <summary>
''' Fifth level, matched against field 4; its children are the KC2_Node leaves.
''' </summary>
Public Class KC1_Node
    Private _condition As String
    Private _KC2_Nodes As List(Of KC2_Node) = New List(Of KC2_Node)

    ''' <summary>
    ''' condition2 becomes the leaf's Condition, and the explanations are stored only on that leaf.
    ''' </summary>
    Public Sub New(condition1 As String, condition2 As String, explanation1 As String, explanation2 As String)
        _condition = condition1
        _KC2_Nodes.Add(New KC2_Node(condition2, explanation1, explanation2))
    End Sub

    Public Property KC2_Nodes As List(Of KC2_Node)
        Get
            Return _KC2_Nodes
        End Get
        Set(value As List(Of KC2_Node))
            _KC2_Nodes = value
        End Set
    End Property
    Public Property Condition As String
        Get
            Return _condition
        End Get
        Set(value As String)
            _condition = value
        End Set
    End Property
End Class

''' <summary>
''' Leaf level, matched against field 5; it holds no children, only the texts from fields 6 and 7.
''' </summary>
Public Class KC2_Node
    Private _condition As String
    Private _explanation1 As String
    Private _explanation2 As String


    Public Sub New(condition As String, explanation1 As String, explanation2 As String)
        _condition = condition
        _explanation1 = explanation1
        _explanation2 = explanation2
    End Sub

    ''' <summary>
    ''' Set by Load from field 6 and overwritten when a later row repeats the same six conditions.
    ''' </summary>
    Public Property Explanation1 As String
        Get
            Return _explanation1
        End Get
        Set(value As String)
            _explanation1 = value
        End Set
    End Property
    ''' <summary>
    ''' Set by Load from field 7 under the same overwrite rule as Explanation1.
    ''' </summary>
    Public Property Explanation2 As String
        Get
            Return _explanation2
        End Get
        Set(value As String)
            _explanation2 = value
        End Set
    End Property
    Public Property Condition As String
        Get
            Return _condition
        End Get
        Set(value As String)
            _condition = value
        End Set
    End Property
End Class
