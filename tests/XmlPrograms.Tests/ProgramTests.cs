/*
 * Runs each sample program's entry point in-process, with the working folder and console output
 * swapped, and checks the printed text. One test instead calls a context type's namespace lookup
 * and function resolution directly. Run swaps process-wide state and restores it afterwards.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using System.Xml;
using Xunit;

// The programs read from the current folder and write to Console.Out, both process-wide.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class ProgramTests
{
    /// <summary>
    /// CallerFilePath fills self with this source file's path at compile time, so going two levels
    /// above its folder reaches the folder that holds the 00N_part sample folders.
    /// </summary>
    static string Root([CallerFilePath] string self = "") => Path.GetFullPath(Path.Combine(Path.GetDirectoryName(self), "..", ".."));

    // Runs the program's own entry point in folder and returns what it printed.
    static string Run(string assembly, string folder)
    {
        string before = Environment.CurrentDirectory;
        TextWriter stdout = Console.Out;
        StringWriter output = new StringWriter();
        try
        {
            Environment.CurrentDirectory = folder;
            Console.SetOut(output);
            MethodInfo main = Assembly.Load(assembly).EntryPoint;
            // A Main with a parameter gets an empty argument array, since passing null to a
            // one-parameter method makes Invoke throw a parameter count error.
            main.Invoke(null, main.GetParameters().Length == 0 ? null : new object[] { new string[0] });
        }
        finally
        {
            // Restoring in finally keeps a throwing program from leaving later tests writing into
            // this buffer or running in its folder.
            Console.SetOut(stdout);
            Environment.CurrentDirectory = before;
        }
        return output.ToString();
    }

    /// <summary>
    /// Escaping makes characters such as the ? in "&lt;?xml" match literally.
    /// </summary>
    static int Count(string text, string part) => Regex.Matches(text, Regex.Escape(part)).Count;

    [Fact]
    public void CustomFunctionQueryGetsTheFirstTitle()
    {
        string output = Run("CustomXPathFunction", Path.Combine(Root(), "001_part", "src"));
        Assert.Contains("Custom function 2 called with argument : Pride And Prejudice" + Environment.NewLine + "0" + Environment.NewLine, output);
    }

    [Fact]
    public void CustomFunctionQueryWithoutBooksPrintsTheException()
    {
        string empty = Directory.CreateTempSubdirectory().FullName;
        // A fresh temporary folder has no input files, so the program is expected to print the
        // exception rather than throw it.
        Assert.StartsWith("System.IO.FileNotFoundException", Run("CustomXPathFunction", empty));
        Directory.Delete(empty);
    }

    [Fact]
    public void EmployeeIsSerializedWithThePosPrefix()
    {
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(Run("schema2", Path.GetTempPath()));
        Assert.Equal("http://example.org/employee", doc.DocumentElement.NamespaceURI);
        Assert.Equal("http://example.org/positions", doc.DocumentElement.GetAttribute("xmlns:pos"));
        Assert.Equal("Jordan|000-00-0000|pos:Manager", string.Join("|", doc.DocumentElement.ChildNodes[0].InnerText, doc.DocumentElement.ChildNodes[1].InnerText, doc.DocumentElement.ChildNodes[2].InnerText));
    }

    [Fact]
    public void BothMergesPutBothFilesUnderContainer()
    {
        string output = Run("XmlMergeDemo", Path.Combine(Root(), "004_part", "src"));
        // Two merges each yield one Container with both files' roots, yet only one XML declaration
        // appears in all the output.
        Assert.Equal(2, Count(output, "<Container>"));
        Assert.Equal(2, Count(output, "</Products>"));
        Assert.Equal(2, Count(output, "</Materials>"));
        Assert.Equal(1, Count(output, "<?xml"));
    }

    [Fact]
    public void ContextRules()
    {
        CustomContext context = new CustomContext(new NameTable());
        Assert.Equal(string.Empty, context.LookupNamespace("unknown"));

        // The two known names resolve to functions returning 0, while any other name yields a
        // function returning null.
        Assert.Equal(0, context.ResolveFunction("", "CustomFunction", null).Invoke(context, new object[0], null));
        Assert.Equal(0, context.ResolveFunction("", "CustomFunction2", null).Invoke(context, new object[] { "x" }, null));
        Assert.Null(context.ResolveFunction("", "Other", null).Invoke(context, new object[0], null));
    }
}
