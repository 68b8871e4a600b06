// Stand-in for SQLXML's SqlXmlAdapter: Fill loads the command's XML into a DataSet; Update writes
// each changed row back to the table of the mapping schema, the row found by its original values.
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace Microsoft.Data.SqlXml
{
    public class SqlXmlAdapter
    {
        readonly SqlXmlCommand command;

        public SqlXmlAdapter(SqlXmlCommand command)
        {
            this.command = command;
        }

        public void Fill(DataSet dataSet)
        {
            dataSet.ReadXml(command.ExecuteXmlReader(true));
            dataSet.AcceptChanges();
        }

        /// <summary>
        /// Where SQLXML's adapter sends the changes as a DiffGram, this Update runs one INSERT,
        /// UPDATE or DELETE for each changed row over SqlClient. It matches existing rows on all of
        /// their original mapped values.
        /// </summary>
        public void Update(DataSet dataSet)
        {
            var map = command.Map();
            var table = dataSet.Tables[map.Element];
            using (var connection = new SqlConnection(command.ConnectionString))
            {
                connection.Open();
                foreach (DataRow row in table.Rows)
                {
                    if (row.RowState == DataRowState.Unchanged) continue;
                    var sql = new SqlCommand { Connection = connection };
                    var fields = map.Fields.Where(f => table.Columns.Contains(f.Name)).ToList();
                    var columns = fields.Select(f => "[" + f.Column + "]").ToList();
                    var values = fields.Select((f, i) => "@n" + i).ToList();
                    if (row.RowState != DataRowState.Deleted)
                        for (int i = 0; i < fields.Count; i++) sql.Parameters.AddWithValue(values[i], row[fields[i].Name]);
                    var where = string.Join(" AND ", fields.Select((f, i) =>
                    {
                        if (row.RowState == DataRowState.Added) return "";
                        var original = row[f.Name, DataRowVersion.Original];
                        if (original is DBNull) return columns[i] + " IS NULL";
                        sql.Parameters.AddWithValue("@o" + i, original);
                        return columns[i] + " = @o" + i;
                    }));
                    sql.CommandText = row.RowState == DataRowState.Added
                        ? "INSERT INTO [" + map.Relation + "] (" + string.Join(", ", columns) + ") VALUES (" + string.Join(", ", values) + ")"
                        : row.RowState == DataRowState.Deleted ? "DELETE FROM [" + map.Relation + "] WHERE " + where
                        : "UPDATE [" + map.Relation + "] SET " + string.Join(", ", columns.Select((c, i) => c + " = " + values[i])) + " WHERE " + where;
                    sql.ExecuteNonQuery();
                }
            }
            dataSet.AcceptChanges();
        }
    }
}
