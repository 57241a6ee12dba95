' Test helper: a package's exe that writes the arguments it was started with to args.txt beside it.
Module ArgsEcho
  Sub Main(args As String())
    IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "args.txt"), String.Join(" ", args))
  End Sub
End Module
