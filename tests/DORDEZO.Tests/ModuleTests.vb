''' <summary>Module routines of the first commit that need no host objects.</summary>
Public Class ModuleTests

    <Fact>
    Public Sub IsNHDLayer_KnowsNHDNamesWhateverTheirPrefixAndCase()
        Assert.True(DORDEZO.mdlShared.IsNHDLayer("hydro.NHDFlowline"))
        ' Lower case and a trailing suffix still match.
        Assert.True(DORDEZO.mdlShared.IsNHDLayer("nhdpointeventfc_backup"))
        Assert.False(DORDEZO.mdlShared.IsNHDLayer("HEMPointEventFC"))
    End Sub

    <Fact>
    Public Sub TruncName_KeepsWhatFollowsTheFirstDot()
        Assert.Equal("ROADS", DORDEZO.mdlShared.truncName("own.ROADS"))
        ' Only the text up to the first dot is dropped, so "db.own.tab" keeps "own.tab".
        Assert.Equal("own.tab", DORDEZO.mdlShared.truncName("db.own.tab"))
        Assert.Equal("ROADS", DORDEZO.mdlShared.truncName("ROADS"))
    End Sub

End Class
