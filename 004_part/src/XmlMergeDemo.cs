using System;
using System.Xml;

class XmlMergeDemo
{
    static void Main(string[] args)
    {
        MergeUsingDOM();
        MergeUsingReaderWriter();
    }

    static void MergeUsingDOM()
    {
        XmlDocument xdoc;
        XmlNode dest;
        XmlNode imp;

        // Create the destination document.
        xdoc = new XmlDocument();

        // Create a root node and append to end of document.
        dest = xdoc.CreateElement("Container");
        xdoc.AppendChild(dest);

        // Load the first document, import its document element as a node into the 
        // target document and append it to the target node list.
        XmlDocument doc1 = new XmlDocument();
        doc1.Load("product.xml");
        // ImportNode copies the node into xdoc's ownership; appending doc1's element directly
        // would throw because it belongs to another document. Deep copy keeps all descendants.
        imp = xdoc.ImportNode(doc1.DocumentElement, true);
        xdoc.DocumentElement.AppendChild(imp);

        // Do the same once again.
        doc1.Load("material.xml");
        imp = xdoc.ImportNode(doc1.DocumentElement, true );
        xdoc.DocumentElement.AppendChild( imp );

        // Finally output the result.
        XmlTextWriter writer     = new XmlTextWriter(Console.Out);
        writer.Formatting        = Formatting.Indented;
        xdoc.WriteTo(writer);
        Console.WriteLine("\n\n");
    }

    static void MergeUsingReaderWriter()
    {
        // Write to the console.
        XmlTextWriter writer = new XmlTextWriter(Console.Out);
        writer.Formatting = Formatting.Indented;

        // Start doc.
        writer.WriteStartDocument();

        // Add root.
        writer.WriteStartElement("Container");

        // Add first document.
        XmlTextReader reader = new XmlTextReader("product.xml");
        // MoveToContent skips the XML declaration, so WriteNode copies only the document
        // element and its subtree under Container.
        reader.MoveToContent();
        writer.WriteNode(reader, true);
        reader.Close();

        // Add second document.
        reader = new XmlTextReader("material.xml");
        reader.MoveToContent();
        writer.WriteNode(reader, true);
        reader.Close();

        // Closes Container; omitting it leaves the merged document unterminated.
        writer.WriteEndElement();

        writer.WriteEndDocument();
        Console.WriteLine("\n\n");
    }
}
