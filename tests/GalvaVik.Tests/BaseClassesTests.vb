Imports GalvaVik.Designer

Public Class BaseClassesTests

    <Fact>
    Public Sub RedirectUrlParameterTellsAControlNameFromAKnownExpressionPrefix()
        ' The text inside the braces is split at its colons: the control name OrderGrid, the
        ' NoUrlEncode flag, key type FV, and key value CustomerID.
        Dim withControl As RedirectUrlParameter = RedirectUrlParameter.Parse("id={OrderGrid:NoUrlEncode:FV:CustomerID}")
        Assert.Equal("OrderGrid", withControl.ControlName)
        Assert.True(withControl.NoUrlEncode)
        Assert.Equal(RedirectUrlParameter.KeyType.FV, withControl.Key)
        Assert.Equal("CustomerID", withControl.KeyValue)

        ' When a known key prefix comes first, no control name is taken; the prefix is matched
        ' without regard to case, so "fvs" gives FVS.
        Dim prefixOnly As RedirectUrlParameter = RedirectUrlParameter.Parse("id={fvs:Name}")
        Assert.Null(prefixOnly.ControlName)
        Assert.Equal(RedirectUrlParameter.KeyType.FVS, prefixOnly.Key)

        ' "Other" is not a key type, yet it is not read as a control name either; the key falls
        ' back to PK.
        Dim constant As RedirectUrlParameter = RedirectUrlParameter.Parse("id={Other:Name}")
        Assert.Null(constant.ControlName)
        Assert.Equal(RedirectUrlParameter.KeyType.PK, constant.Key)
    End Sub

    <Fact>
    Public Sub SelectOptionParseOptionsPairsDelimitedValuesAndDropsAnOddOne()
        ' The five comma-separated items pair up into two options, and the quotes keep "v,2" as
        ' one item; the fifth item, v3, has no display text, so it is dropped.
        Dim options As SelectOption() = SelectOption.ParseOptions("v1,Text 1,""v,2"",Text 2,v3")
        Assert.Equal(2, options.Length)
        Assert.Equal("v1", options(0).Value)
        Assert.Equal("Text 1", options(0).Display)
        Assert.Equal("v,2", options(1).Value)
        Assert.Equal("Text 2", options(1).Display)
        ' Input that is only whitespace gives an empty array, not one blank option.
        Assert.Empty(SelectOption.ParseOptions("  "))
    End Sub

End Class
