// Stand-in for Microsoft's ADODB data-access library (a COM library that is not on these machines):
// the members that DatabaseDialog calls, handed on to System.Data.Odbc, so that an ODBC connection
// string reaches a real database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;

namespace ADODB
{
    public enum ObjectStateEnum
    {
        adStateClosed = 0,
        adStateOpen = 1
    }

    public enum DataTypeEnum
    {
        adVarWChar = 202
    }

    public enum ParameterDirectionEnum
    {
        adParamInput = 1
    }

    public class Connection
    {
        internal readonly OdbcConnection m_Connection = new OdbcConnection();

        public string ConnectionString
        {
            get { return m_Connection.ConnectionString; }
            set { m_Connection.ConnectionString = value; }
        }

        public ObjectStateEnum State
        {
            get { return m_Connection.State == ConnectionState.Open ? ObjectStateEnum.adStateOpen : ObjectStateEnum.adStateClosed; }
        }

        public void Open()
        {
            m_Connection.Open();
        }

        public void Close()
        {
            m_Connection.Close();
        }
    }

    public class Parameter
    {
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class Parameters
    {
        internal readonly List<Parameter> m_Items = new List<Parameter>();

        public void Append(Parameter Item)
        {
            m_Items.Add(Item);
        }
    }

    public class Command
    {
        public Connection ActiveConnection { get; set; }
        public string CommandText { get; set; }
        public Parameters Parameters { get; } = new Parameters();

        /// <summary>
        /// Type, Direction and Size are dropped here, so ODBC infers each parameter's type from its
        /// .NET value, whereas ADODB's CreateParameter types the parameter from them.
        /// </summary>
        public Parameter CreateParameter(string Name, DataTypeEnum Type, ParameterDirectionEnum Direction, int Size, object Value)
        {
            return new Parameter { Name = Name, Value = Value };
        }

        public Recordset Execute()
        {
            OdbcCommand command = ActiveConnection.m_Connection.CreateCommand();
            command.CommandText = CommandText;
            foreach (Parameter parameter in Parameters.m_Items)
                command.Parameters.AddWithValue(parameter.Name, parameter.Value);
            return new Recordset(command.ExecuteReader());
        }
    }

    /// <summary>
    /// A forward-only recordset over the rows of a query.
    /// </summary>
    public class Recordset
    {
        readonly OdbcDataReader m_Reader;

        internal Recordset(OdbcDataReader reader)
        {
            m_Reader = reader;
            EOF = !reader.Read();
            Fields = new Fields(reader);
        }

        public bool EOF { get; private set; }
        public Fields Fields { get; }

        /// <summary>
        /// Past the last row this only keeps EOF true, whereas ADODB raises an error for MoveNext
        /// at EOF.
        /// </summary>
        public void MoveNext()
        {
            EOF = !m_Reader.Read();
        }

        public void Close()
        {
            m_Reader.Close();
        }
    }

    public class Fields
    {
        readonly OdbcDataReader m_Reader;

        internal Fields(OdbcDataReader reader)
        {
            m_Reader = reader;
        }

        public int Count
        {
            get { return m_Reader.FieldCount; }
        }

        public Field this[int Index]
        {
            get { return new Field(m_Reader, Index); }
        }
    }

    public class Field
    {
        readonly OdbcDataReader m_Reader;
        readonly int m_Index;

        internal Field(OdbcDataReader reader, int index)
        {
            m_Reader = reader;
            m_Index = index;
        }

        public string Name
        {
            get { return m_Reader.GetName(m_Index); }
        }

        public object Value
        {
            get { return m_Reader.GetValue(m_Index); }
        }
    }
}
