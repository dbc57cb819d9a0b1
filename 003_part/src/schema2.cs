using System;

/// <summary>
/// Both attributes place the Employee root element and its child elements in the employee
/// namespace.
/// </summary>
[System.Xml.Serialization.XmlTypeAttribute(Namespace="http://example.org/employee")]
[System.Xml.Serialization.XmlRootAttribute(Namespace="http://example.org/employee")]
public class Employee {
    
    public string name;
    
    public string id;
    
    public string position;
    
    /// <summary>
    /// XmlSerializer needs this parameterless constructor to create instances.
    /// </summary>
    public Employee() {
    }
    
    public Employee(string name, string id, string position) {
        this.name = name;
        this.id = id;
        this.position = position;
    }
}


public class Test 
{ 
    static void Main()
    {
        Employee a = new Employee("Jordan", "000-00-0000", "pos:Manager");
        System.Xml.Serialization.XmlSerializer s = new System.Xml.Serialization.XmlSerializer(typeof(Employee ));
        System.Xml.Serialization.XmlSerializerNamespaces ns = new System.Xml.Serialization.XmlSerializerNamespaces();
        // The prefix only adds an xmlns:pos declaration on the root; the "pos:Manager" value is
        // still written as plain string text.
        ns.Add("pos", "http://example.org/positions");
        s.Serialize(Console.Out, a, ns);
    }
}
