using System;
using System.Xml;
using System.Xml.Xsl;
using System.Xml.XPath;

/// <summary>
/// XmlFunctionDemo loads books.xml, compiles an XPath expression that calls a custom function,
/// attaches a CustomContext so the function name and the "my" prefix can be resolved, and prints
/// what evaluation returns.
/// </summary>
class XmlFunctionDemo
{
    public static void Main()
    {
        // This is a relative path, so XmlDocument.Load resolves it against the current working
        // directory.
        string fileName = "books.xml";

        try
        {
            // XPath query string.
            string xpathQuery = "CustomFunction2(string(//my:book/title))";

            // Create a new document.
            XmlDocument doc = new XmlDocument();

            // Load an XML document.
            doc.Load(fileName);

            // Create an XPathNavigator.
            XPathNavigator nav = doc.CreateNavigator();

            // Compile the XPath expression to be evaluated.
            XPathExpression opXP = nav.Compile(xpathQuery);

            // The "my" prefix has to be mapped and the context set on opXP before Evaluate runs,
            // because a prefix or function that cannot be resolved makes evaluation throw.
            CustomContext myContext = new CustomContext(new NameTable());
            Console.WriteLine("context created");

            myContext.AddNamespace("my", "urn:http//www.placeholder-name-here.com/schema/");
            Console.WriteLine("ns added");
            // This call goes through the overridden LookupNamespace, so it prints the URI that
            // AddNamespace just mapped.
            Console.WriteLine(myContext.LookupNamespace("my"));

            // Set the custom context for the expression.
            opXP.SetContext(myContext);
            Console.WriteLine("Context set now calling evaluate");

            // Evaluate the query on the XPathNavigator.
            Console.WriteLine(nav.Evaluate(opXP));
        }
        catch (Exception e)
        {
            // A missing file, a bad query or a resolution failure ends up here, and the whole
            // exception is printed, stack trace included.
            Console.WriteLine(e);
        }
    }
}

/// <summary>
/// CustomXsltFunction keeps the arity, the types and the function name given by ResolveFunction,
/// and Invoke uses the stored name to pick a method.
/// </summary>
class CustomXsltFunction : IXsltContextFunction
{
    private int minargs;
    private int maxargs;
    private XPathResultType returnType;
    private XPathResultType[] argTypes;
    private string name;

    public CustomXsltFunction(int minargs, int maxargs, XPathResultType returnType, XPathResultType[] argTypes, string name)
    {
        this.minargs = minargs;
        this.maxargs = maxargs;
        this.returnType = returnType;
        this.argTypes = argTypes;
        this.name = name;
    }

    public int Minargs { get { return minargs; } }
    public int Maxargs { get { return maxargs; } }
    public XPathResultType ReturnType { get { return returnType; } }
    public XPathResultType[] ArgTypes { get { return argTypes; } }

    /// <summary>
    /// For CustomFunction2(string(//my:book/title)), name is "CustomFunction2" and args[0] is the
    /// text of the first matching title in document order, or "" if none matches; the call then
    /// returns 0. A name that matches neither branch returns null.
    /// </summary>
    public object Invoke(XsltContext xsltContext, object[] args, System.Xml.XPath.XPathNavigator docContext)
    {
        Console.WriteLine("IXsltContextFunction Invoke called");


        if (name == "CustomFunction")
            return CustomFunction();
        else if (name == "CustomFunction2")
            return CustomFunction2((string)args[0]);
        else
            return null;
    }

    /// <summary>
    /// Both methods return the int 0, which reaches the engine boxed as an object.
    /// </summary>
    private int CustomFunction()
    {
        Console.WriteLine("Custom function called");
        return 0;
    }
    private int CustomFunction2(string input)
    {
        Console.WriteLine("Custom function 2 called with argument : {0}", input);
        return 0;
    }
}

/// <summary>
/// Every variable reference resolves to this class, which reports a global, non-parameter variable
/// of type Any whose value is null.
/// </summary>
class CustomXsltVariable : System.Xml.Xsl.IXsltContextVariable
{
    public CustomXsltVariable()
    {
        Console.WriteLine("IXsltContextVariable constructor called");
    }

    public bool IsLocal
    {
        get
        {
            Console.WriteLine("IXsltContextVariable IsLocal called");
            return false;
        }
    }


    public bool IsParam
    {
        get
        {
            Console.WriteLine("IXsltContextVariable IsParam called");
            return false;
        }
    }


    public System.Xml.XPath.XPathResultType VariableType
    {
        get
        {
            Console.WriteLine("IXsltContextVariable VariableType called");
            return XPathResultType.Any;
        }
    }


    public object Evaluate(System.Xml.Xsl.XsltContext xsltContext)
    {
        Console.WriteLine("IXsltContextVariable Evaluate called");
        return null;
    }
}

class CustomContext : System.Xml.Xsl.XsltContext
{

    /// <summary>
    /// Both flags are set to false in the constructor and never change, so Whitespace and
    /// PreserveWhitespace report false for every node.
    /// </summary>
    private bool whitespace;
    private bool preserveWhitespace;

    public CustomContext(NameTable nt)
      : base(nt)
    {
        Console.WriteLine("Constructor called");
        whitespace = false;
        preserveWhitespace = false;
    }

    public override IXsltContextVariable ResolveVariable(string prefix, string name)
    {
        Console.WriteLine("REsolveVariabel called");
        return new CustomXsltVariable();
    }

    /// <summary>
    /// Every name, with or without a prefix, resolves to a new function that allows zero or one
    /// argument and returns a Number; the name is passed on so that Invoke can dispatch on it.
    /// </summary>
    public override IXsltContextFunction ResolveFunction(string prefix, string name, XPathResultType[] ArgTypes)
    {
        Console.WriteLine("ResolveFunction called");
        return new CustomXsltFunction(0, 1, XPathResultType.Number, null, name);
    }

    public override bool Whitespace
    {
        get
        {
            Console.WriteLine("Whitespace called");
            return whitespace;
        }
    }

    public override bool PreserveWhitespace(System.Xml.XPath.XPathNavigator node)
    {
        Console.WriteLine("PreserveWhitespace called");
        return preserveWhitespace;
    }

    /// <summary>
    /// It returns 0 for every pair, so all documents count as equal in document order.
    /// </summary>
    public override int CompareDocument(string doc1, string doc2)
    {
        Console.WriteLine("CompareDocument called");
        return 0;
    }

    /// <summary>
    /// A prefix with no mapping gives string.Empty here rather than null.
    /// </summary>
    public override string LookupNamespace(string prefix)
    {
        string ns = base.LookupNamespace(prefix);
        if (ns == null)
            return string.Empty;
        else
            return ns;
    }
}
