Imports App.Helpers

Public Class CommandLineArgsHelperTests

  <Fact>
  Public Sub NormalizeKeepsSlashSwitchesUppercasedWithTheValueAfterTheFirstEquals()
    ' "plain" has no slash and "/" no name, so both are dropped, as is Nothing; " /jx=ab== " is
    ' trimmed and split only at its first '=', keeping "ab=="; "/fver=" gives Nothing as its
    ' value.
    Dim lst = CommandLineArgsHelper.NormalizeArgsToList({"/noupdate", "plain", "/", " /jx=ab== ", "/fver=", Nothing}, Nothing)

    Assert.Equal({New KeyValuePair(Of String, String)("NOUPDATE", Nothing),
                  New KeyValuePair(Of String, String)("JX", "ab=="),
                  New KeyValuePair(Of String, String)("FVER", Nothing)}, lst)
  End Sub

  <Fact>
  Public Sub GetArgListValueTakesTheFirstMatchAndLeavesTheValueWhenMissing()
    Dim lst = CommandLineArgsHelper.NormalizeArgsToList({"/fprodappid=a", "/fprodappid=b"}, Nothing)
    Dim value As String = "unchanged"

    ' True removes the matched item, which is why the next lookup finds "b" and the list ends with
    ' one item; names match whatever their case.
    Assert.True(CommandLineArgsHelper.GetArgListValue(lst, "fprodappid", value, True))
    Assert.Equal("a", value)
    Assert.True(CommandLineArgsHelper.GetArgListValue(lst, "FPRODAPPID", value, False))
    Assert.Equal("b", value)
    Assert.False(CommandLineArgsHelper.GetArgListValue(lst, "fpid", value, True))
    Assert.Equal("b", value)
    Assert.Single(lst)
  End Sub

  <Fact>
  Public Sub StartwaitShowsItsBoxBeforeAnyWindowOfTheProgram()
    ' RunApp hands drive the topmost form, so the box must come up with both ids set to the empty
    ' GUID.
    Assert.True(TestEnv.RunApp(Function(f) TestEnv.IsBox(f), "/startwait", "/appupdatefrompck", "/fprodid=" & Guid.Empty.ToString(), "/fprodappid=" & Guid.Empty.ToString()))
  End Sub

End Class
