// Stand-in for SQLXML's SqlXmlCommand, SqlXmlParameter and SqlXmlCommandType: the members that
// the project calls, answering through System.Data.SqlClient. A Sql command ending in FOR XML AUTO
// gives an element a row, named after its table, with the columns as attributes; an XPath (or
// Template) command names an element of the mapping schema at SchemaPath, whose sql:relation and
// sql:field annotations say which table and columns fill it.
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Xsl;

namespace Microsoft.Data.SqlXml
{
    public enum SqlXmlCommandType { Sql, XPath, Template }

    public class SqlXmlParameter
    {
        public object Value { get; set; }
    }

    public class SqlXmlCommand
    {
        const string Xsd = "http://www.w3.org/2001/XMLSchema", Mapping = "urn:schemas-microsoft-com:mapping-schema";
        readonly List<SqlXmlParameter> parameters = new List<SqlXmlParameter>();
        internal readonly string ConnectionString;

        public SqlXmlCommand(string connectionString)
        {
            // SQLXML's SqlXmlCommand takes an OLE DB connection string that has a Provider key.
            // Here that key is dropped and the rest goes to SqlConnectionStringBuilder, which
            // throws on any key it does not know.
            var given = new DbConnectionStringBuilder { ConnectionString = connectionString };
            var builder = new SqlConnectionStringBuilder();
            foreach (string key in given.Keys)
                if (!key.Equals("Provider", StringComparison.OrdinalIgnoreCase))
                    builder[key] = given[key];
            ConnectionString = builder.ConnectionString;
        }

        public string RootTag { get; set; }
        public string CommandText { get; set; }
        public SqlXmlCommandType CommandType { get; set; }
        public string SchemaPath { get; set; }
        public string XslPath { get; set; }

        public SqlXmlParameter CreateParameter()
        {
            var parameter = new SqlXmlParameter();
            parameters.Add(parameter);
            return parameter;
        }

        public void ExecuteToStream(Stream output)
        {
            var settings = new XmlWriterSettings { ConformanceLevel = ConformanceLevel.Fragment, Encoding = new UTF8Encoding(false) };
            using (var writer = XmlWriter.Create(output, settings))
            {
                if (XslPath == null)
                    Write(writer);
                else
                {
                    var transform = new XslCompiledTransform();
                    using (var xsl = XmlReader.Create(File.OpenRead(XslPath)))
                        transform.Load(xsl);
                    transform.Transform(ExecuteXmlReader(true), writer);
                }
            }
        }

        public Stream ExecuteStream()
        {
            var stream = new MemoryStream();
            ExecuteToStream(stream);
            stream.Position = 0;
            return stream;
        }

        public XmlReader ExecuteXmlReader()
        {
            return XslPath == null ? ExecuteXmlReader(false) : XmlReader.Create(ExecuteStream(), Fragments);
        }

        static readonly XmlReaderSettings Fragments = new XmlReaderSettings { ConformanceLevel = ConformanceLevel.Fragment };

        internal XmlReader ExecuteXmlReader(bool rooted)
        {
            var text = new StringWriter();
            using (var writer = XmlWriter.Create(text, new XmlWriterSettings { ConformanceLevel = ConformanceLevel.Fragment }))
            {
                if (rooted && RootTag == null) writer.WriteStartElement("ROOT");
                Write(writer);
            }
            return XmlReader.Create(new StringReader(text.ToString()), Fragments);
        }

        /// <summary>Writes the rows the command selects, inside RootTag when one is set.</summary>
        void Write(XmlWriter writer)
        {
            if (RootTag != null) writer.WriteStartElement(RootTag);
            // A Template command runs here just like XPath, naming a schema element, whereas
            // SQLXML takes a template document as its CommandText.
            if (CommandType == SqlXmlCommandType.Sql)
                WriteAuto(writer);
            else
                WriteMapped(writer, Map());
            if (RootTag != null) writer.WriteEndElement();
        }

        void WriteAuto(XmlWriter writer)
        {
            var sql = Regex.Replace(CommandText, @"\s+FOR\s+XML\s+AUTO\b.*$", "", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            int marker = 0;
            sql = Regex.Replace(sql, @"\?", m => "@p" + marker++);
            var from = Regex.Match(sql, @"\bFROM\s+([\w.\[\] ]+?)(\s+(WHERE|ORDER|GROUP)\b|\s*$)", RegexOptions.IgnoreCase);
            var table = from.Groups[1].Value.Split('.').Last().Trim('[', ']', ' ');
            Query(sql, reader =>
            {
                writer.WriteStartElement(XmlConvert.EncodeLocalName(table));
                for (int i = 0; i < reader.FieldCount; i++)
                    if (!reader.IsDBNull(i))
                        writer.WriteAttributeString(XmlConvert.EncodeLocalName(reader.GetName(i)), Text(reader.GetValue(i)));
                writer.WriteEndElement();
            });
        }

        internal Map Map()
        {
            var schema = new XmlDocument();
            using (var file = File.OpenRead(SchemaPath))
                schema.Load(file);
            var names = new XmlNamespaceManager(schema.NameTable);
            names.AddNamespace("xsd", Xsd);
            // CommandText is matched as a bare element name, so an XPath with steps or predicates
            // finds no element and throws. SQLXML instead evaluates the XPath against the mapping
            // schema.
            var element = (XmlElement)schema.SelectSingleNode("/xsd:schema/xsd:element[@name='" + CommandText + "']", names)
                ?? throw new InvalidOperationException("The mapping schema has no element " + CommandText + ".");
            var map = new Map { Element = CommandText, Relation = Annotation(element, "relation") };
            // Every descendant xsd:attribute and xsd:element becomes a column of the one
            // sql:relation table, and sql:relationship is not read. SQLXML, by contrast, can map
            // nested elements to other tables.
            foreach (XmlElement field in element.SelectNodes(".//xsd:attribute|.//xsd:element", names))
                map.Fields.Add((field.GetAttribute("name"), Annotation(field, "field"), field.LocalName == "attribute"));
            return map;
        }

        static string Annotation(XmlElement node, string name)
        {
            return node.HasAttribute(name, Mapping) ? node.GetAttribute(name, Mapping) : node.GetAttribute("name");
        }

        void WriteMapped(XmlWriter writer, Map map)
        {
            Query("SELECT " + string.Join(", ", map.Fields.Select(f => "[" + f.Column + "]")) + " FROM [" + map.Relation + "]", reader =>
            {
                writer.WriteStartElement(map.Element);
                for (int i = 0; i < map.Fields.Count; i++)
                    if (map.Fields[i].Attribute && !reader.IsDBNull(i))
                        writer.WriteAttributeString(map.Fields[i].Name, Text(reader.GetValue(i)));
                for (int i = 0; i < map.Fields.Count; i++)
                    if (!map.Fields[i].Attribute && !reader.IsDBNull(i))
                        writer.WriteElementString(map.Fields[i].Name, Text(reader.GetValue(i)));
                writer.WriteEndElement();
            });
        }

        void Query(string sql, Action<SqlDataReader> row)
        {
            using (var connection = new SqlConnection(ConnectionString))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < parameters.Count; i++)
                    command.Parameters.AddWithValue("@p" + i, parameters[i].Value ?? DBNull.Value);
                connection.Open();
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        row(reader);
            }
        }

        static string Text(object value)
        {
            switch (value)
            {
                case bool b: return b ? "1" : "0";
                case DateTime d: return d.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
                default: return Convert.ToString(value, CultureInfo.InvariantCulture);
            }
        }
    }

    /// <summary>What a mapping schema says of one element: its table and, in order, its fields.</summary>
    internal class Map
    {
        public string Element, Relation;
        public List<(string Name, string Column, bool Attribute)> Fields = new List<(string, string, bool)>();
    }
}
