Imports Xunit

Public Class ResultsTreeTests
    <Fact>
    Public Sub Load_BuildsTreeFromShippedCsv()
        Dim tree = ResultsTree.Load()

        ' The header is no node, and the GV conditions keep the order of their first rows.
        Assert.Equal({"Norm", "Above"}, tree.GV_Nodes.Select(Function(n) n.Condition))
        Dim gvNorm = tree.GV_Nodes(0)
        Assert.Equal({"Norm", "Above"}, gvNorm.AV_Nodes.Select(Function(n) n.Condition))
        Dim lbNorm = Assert.Single(gvNorm.AV_Nodes(0).Lactobacillus_Nodes)
        Assert.Equal({"Norm", "Above"}, lbNorm.Bacteria_Nodes.Select(Function(n) n.Condition))
        ' The last row joins the first row's branch down to KC1, after a row with another GV.
        Dim kc1 = Assert.Single(lbNorm.Bacteria_Nodes(0).KC1_Nodes)
        Assert.Equal({"Valid", "Invalid"}, kc1.KC2_Nodes.Select(Function(n) n.Condition))
        Dim leaf = kc1.KC2_Nodes(1)
        Assert.Equal("Explanation 5", leaf.Explanation1)
        Assert.Equal("Пояснение 5", leaf.Explanation2)
    End Sub
End Class
