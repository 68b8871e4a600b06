// Stand-in for SQL Server: runs T-SQL, parsed with ScriptDom, on an in-memory SQLite database
// and writes the answers as TDS tokens. Stored procedures are kept as their CREATE text.
using System.Globalization;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServer;

/// <summary>An error with SQL Server's number, class and message.</summary>
public class SqlError(int number, int errorClass, string message) : Exception(message)
{
    public int Number = number, Class = errorClass;
}

public class Engine
{
    readonly SqliteConnection db = new("Data Source=:memory:");
    readonly Sql160ScriptGenerator generator = new();

    public Engine(string seed)
    {
        db.Open();
        Sqlite("CREATE TABLE sys_procedures (name TEXT PRIMARY KEY COLLATE NOCASE, definition TEXT)");
        Sqlite("CREATE VIEW INFORMATION_SCHEMA_TABLES AS SELECT 'northwind' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, " +
            "name AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table' " +
            "AND name NOT LIKE 'sqlite_%' AND name <> 'sys_procedures'");
        Sqlite("CREATE VIEW INFORMATION_SCHEMA_ROUTINES AS SELECT 'northwind' AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, " +
            "name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE, definition AS ROUTINE_DEFINITION FROM sys_procedures");
        Batch(seed, new TdsWriter());
    }

    /// <summary>Runs a SQL batch; each statement answers with its results and a DONE token.</summary>
    public void Batch(string sql, TdsWriter output)
    {
        lock (db)
        {
            try
            {
                // Each statement gets a new, empty variable dictionary, so a value stored by SET
                // is gone by the next statement. SQL Server keeps variables for the whole batch.
                foreach (var batch in Parse(sql).Batches)
                    foreach (var statement in batch.Statements)
                        Run(statement, new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase), output, 0xFD);
            }
            catch (SqlError error)
            {
                output.Error(error.Number, error.Class, error.Message);
                output.Done(0xFD, 0x02);
                return;
            }
            output.Done(0xFD, 0);
        }
    }

    /// <summary>Runs an RPC: sp_executesql or a stored procedure, then returns the output parameters.</summary>
    public void Rpc(string name, List<(string Name, bool Output, WireType Type, object Value)> parameters, TdsWriter output)
    {
        lock (db)
        {
            var variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            try
            {
                if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                {
                    foreach (var p in parameters.Skip(2)) variables[p.Name] = p.Value;
                    foreach (var statement in Parse((string)parameters[0].Value).Batches.SelectMany(b => b.Statements))
                        Run(statement, variables, output, 0xFF);
                }
                else
                {
                    var procedure = Procedure(name);
                    // A declared parameter that the call leaves out becomes null, whereas SQL
                    // Server uses the procedure's default or fails when there is none.
                    foreach (var declared in procedure.Parameters.Select(p => p.VariableName.Value))
                        variables[declared] = parameters.FirstOrDefault(p => string.Equals(p.Name, declared, StringComparison.OrdinalIgnoreCase)).Value;
                    foreach (var statement in procedure.StatementList.Statements)
                        Run(statement, variables, output, 0xFF);
                }
            }
            catch (SqlError error)
            {
                output.Error(error.Number, error.Class, error.Message);
                output.Done(0xFE, 0x02);
                return;
            }
            // The return status is always 0, where SQL Server sends the value of the procedure's
            // RETURN.
            output.ReturnStatus(0);
            for (int i = 0; i < parameters.Count; i++)
                if (parameters[i].Output)
                    output.ReturnValue(i, parameters[i].Name, parameters[i].Type, variables.GetValueOrDefault(parameters[i].Name));
            output.Done(0xFE, 0);
        }
    }

    static TSqlScript Parse(string sql)
    {
        var script = (TSqlScript)new TSql160Parser(true).Parse(new StringReader(sql), out var errors);
        if (errors.Count > 0)
            throw new SqlError(102, 15, $"Incorrect syntax near '{Near(sql, errors[0].Offset)}'.");
        return script;
    }

    static string Near(string sql, int offset) => Regex.Match(sql[Math.Min(offset, sql.Length)..], @"^\s*(\S+)").Groups[1].Value;

    CreateProcedureStatement Procedure(string name)
    {
        var bare = name.Split('.').Last().Trim('[', ']');
        var definition = Scalar("SELECT definition FROM sys_procedures WHERE name = @name", new() { ["@name"] = bare }) as string
            ?? throw new SqlError(2812, 16, $"Could not find stored procedure '{name}'.");
        return (CreateProcedureStatement)Parse(definition).Batches[0].Statements[0];
    }

    void Run(TSqlStatement statement, Dictionary<string, object> variables, TdsWriter output, byte done)
    {
        switch (statement)
        {
            case SelectStatement select:
                Query(select, variables, output, done);
                break;
            case InsertStatement or UpdateStatement or DeleteStatement:
                output.Done(done, 1, Execute(Regex.Replace(Sql(statement), @"^DELETE\s+(?!FROM\s)", "DELETE FROM "), variables));
                break;
            case CreateTableStatement create:
                Execute(CreateTable(create), variables);
                output.Done(done, 1);
                break;
            case DropTableStatement drop:
                foreach (var table in drop.Objects)
                    Execute("DROP TABLE [" + table.BaseIdentifier.Value + "]", variables);
                output.Done(done, 1);
                break;
            case CreateProcedureStatement create:
                Execute("INSERT INTO sys_procedures VALUES (@name, @definition)", new()
                {
                    ["@name"] = create.ProcedureReference.Name.BaseIdentifier.Value,
                    ["@definition"] = string.Concat(create.ScriptTokenStream.Skip(create.FirstTokenIndex)
                        .Take(create.LastTokenIndex - create.FirstTokenIndex + 1).Select(t => t.Text)),
                });
                output.Done(done, 1);
                break;
            case DropProcedureStatement drop:
                foreach (var procedure in drop.Objects)
                    Execute("DELETE FROM sys_procedures WHERE name = @name", new() { ["@name"] = procedure.BaseIdentifier.Value });
                output.Done(done, 1);
                break;
            case IfStatement test:
                var branch = Scalar("SELECT CASE WHEN " + Sql(test.Predicate) + " THEN 1 ELSE 0 END", variables) is 1L
                    ? test.ThenStatement : test.ElseStatement;
                if (branch != null) Run(branch, variables, output, done);
                break;
            case SetVariableStatement set:
                variables[set.Variable.Name] = Scalar("SELECT " + Sql(set.Expression), variables);
                break;
            // IDENTITY_INSERT is ignored, and SQLite accepts explicit values in the identity
            // column either way, where SQL Server rejects them while the option is off.
            case SetIdentityInsertStatement:
                break;
            default:
                // Any other statement fails with error 40000, where SQL Server would run it. This
                // includes DECLARE, RETURN, WHILE and BEGIN...END blocks, even as the branch of an
                // IF.
                throw new SqlError(40000, 16, $"The statement {statement.GetType().Name} is not supported by this server.");
        }
    }

    void Query(SelectStatement select, Dictionary<string, object> variables, TdsWriter output, byte done)
    {
        string limit = "";
        if (select.QueryExpression is QuerySpecification { TopRowFilter: { } top } query)
        {
            // Only the TOP count is kept: PERCENT and WITH TIES are dropped, so TOP 10 PERCENT
            // returns 10 rows.
            limit = " LIMIT " + Sql(top.Expression);
            query.TopRowFilter = null;
        }
        using var command = Command(Sql(select).TrimEnd(';', ' ', '\r', '\n') + limit, variables);
        using var reader = Reader(command);
        var rows = new List<object[]>();
        while (reader.Read())
        {
            var row = new object[reader.FieldCount];
            reader.GetValues(row);
            rows.Add(row);
        }
        var columns = Enumerable.Range(0, reader.FieldCount)
            .Select(i => (reader.GetName(i), Type(Declared(reader, i), rows.Select(r => r[i]).FirstOrDefault(v => v is not DBNull)))).ToList();
        output.ColMetadata(columns);
        foreach (var row in rows) output.Row(row, columns);
        output.Done(done, 1, rows.Count);
    }

    /// <summary>The SQL Server type of a result column, from its declared type or else its value.</summary>
    static WireType Type(string declared, object value) => declared.Trim().ToLowerInvariant() switch
    {
        "int" => WireType.Int,
        "smallint" => WireType.SmallInt,
        "bigint" => WireType.BigInt,
        "bit" => WireType.Bit,
        "money" => WireType.Money,
        "datetime" => WireType.DateTime,
        "float" or "real" => WireType.Float,
        "nchar" or "char" => WireType.FixedString,
        "nvarchar" or "varchar" or "text" => WireType.String,
        var type => value switch
        {
            long number when number < int.MinValue || number > int.MaxValue => WireType.BigInt,
            long => WireType.Int,
            double => WireType.Float,
            null when type == "integer" => WireType.Int,
            _ => WireType.String,
        },
    };

    static string Declared(SqliteDataReader reader, int column)
    {
        try { return reader.GetDataTypeName(column); }
        catch (InvalidOperationException) { return ""; }
    }

    /// <summary>T-SQL turned into SQLite's dialect: one-part names, plain string literals, SQLite's functions.</summary>
    string Sql(TSqlFragment fragment)
    {
        fragment.Accept(new Dialect());
        generator.GenerateScript(fragment, out var sql);
        return sql;
    }

    class Dialect : TSqlFragmentVisitor
    {
        public override void Visit(SchemaObjectName name)
        {
            var schema = name.SchemaIdentifier?.Value;
            while (name.Identifiers.Count > 1) name.Identifiers.RemoveAt(0);
            if (string.Equals(schema, "INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase))
                name.Identifiers[0].Value = "INFORMATION_SCHEMA_" + name.Identifiers[0].Value;
        }

        public override void Visit(MultiPartIdentifier name)
        {
            while (name.Identifiers.Count > 2) name.Identifiers.RemoveAt(0);
        }

        public override void Visit(StringLiteral literal) => literal.IsNational = false;

        public override void Visit(FunctionCall call)
        {
            if (call.FunctionName.Value.Equals("SCOPE_IDENTITY", StringComparison.OrdinalIgnoreCase))
                call.FunctionName.Value = "last_insert_rowid";
        }
    }

    string CreateTable(CreateTableStatement create)
    {
        var columns = new List<string>();
        foreach (var column in create.Definition.ColumnDefinitions)
        {
            var name = "[" + column.ColumnIdentifier.Value + "]";
            // Any IDENTITY column becomes SQLite's autoincrement primary key, whatever its
            // declared type, seed or increment, where SQL Server honours the seed and increment.
            if (column.IdentityOptions != null)
                columns.Add(name + " INTEGER PRIMARY KEY AUTOINCREMENT");
            else
                columns.Add(name + " " + Sql(column.DataType) +
                    (column.Constraints.OfType<NullableConstraintDefinition>().Any(c => !c.Nullable) ? " NOT NULL" : ""));
        }
        // The columns of every PRIMARY KEY or UNIQUE constraint are merged into one primary key,
        // and that key is dropped when an IDENTITY column exists. Column DEFAULT, CHECK and
        // FOREIGN KEY constraints are not carried over.
        var keys = create.Definition.TableConstraints.OfType<UniqueConstraintDefinition>().SelectMany(k => k.Columns)
            .Select(c => c.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList();
        if (!create.Definition.ColumnDefinitions.Any(c => c.IdentityOptions != null) && keys.Count > 0)
            columns.Add("PRIMARY KEY ([" + string.Join("], [", keys) + "])");
        var table = create.SchemaObjectName.BaseIdentifier.Value;
        return $"CREATE TABLE [{table}] ({string.Join(", ", columns)})";
    }

    SqliteCommand Command(string sql, Dictionary<string, object> variables)
    {
        var command = db.CreateCommand();
        command.CommandText = sql;
        foreach (Match name in Regex.Matches(sql, @"@\w+"))
            if (!command.Parameters.Contains(name.Value))
                command.Parameters.AddWithValue(name.Value, variables.TryGetValue(name.Value, out var value) ? Storable(value) : DBNull.Value);
        return command;
    }

    static object Storable(object value) => value switch
    {
        null => DBNull.Value,
        decimal d => (double)d,
        DateTime t => t.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture),
        bool b => b ? 1 : 0,
        _ => value,
    };

    int Execute(string sql, Dictionary<string, object> variables)
    {
        using var command = Command(sql, variables);
        try { return command.ExecuteNonQuery(); }
        catch (SqliteException e) { throw Translate(e); }
    }

    object Scalar(string sql, Dictionary<string, object> variables)
    {
        using var command = Command(sql, variables);
        try { return command.ExecuteScalar() is var value and not DBNull ? value : null; }
        catch (SqliteException e) { throw Translate(e); }
    }

    static SqliteDataReader Reader(SqliteCommand command)
    {
        try { return command.ExecuteReader(); }
        catch (SqliteException e) { throw Translate(e); }
    }

    void Sqlite(string sql) => Execute(sql, new());

    static SqlError Translate(SqliteException e)
    {
        var missing = Regex.Match(e.Message, "no such table: (?:main\\.)?([^'\\s]+)");
        if (missing.Success) return new SqlError(208, 16, $"Invalid object name '{missing.Groups[1].Value}'.");
        // Other SQLite errors all become error 50000 with SQLite's own message, where SQL Server
        // would give its own number and text.
        return new SqlError(50000, 16, e.Message);
    }
}
