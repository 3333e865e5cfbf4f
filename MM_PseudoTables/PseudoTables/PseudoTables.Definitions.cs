/*
 * Reads parts of a table's definition, one stored procedure per method. Each method builds a
 * request for the stored provider with one integer parameter, then hands it by name to the data
 * helper the constructor stored. That helper returns a string, an open reader or a DataTable. The
 * constructor must have matched a provider, because every call goes through `_Helper` and
 * `_Provider`.
 */
using System;
using System.Data;
using MM_DataRequest;
using Microsoft.VisualBasic.CompilerServices;

namespace MM_PseudoTables
{
    /// <summary>
    /// The reads of a table's definition that the Table and DataGridDataEntry pages call, each
    /// through a stored procedure, in the manner of UPDATE_SUBGRID.
    /// </summary>
    public partial class PseudoTables
    {
        /// <summary>
        /// Builds a stored-procedure request with one parameter. A caller that needs more
        /// parameters adds them to the returned request before running it, as
        /// `SEL_DATA_FROM_MMCOLUMNDEF` does with `COLUMN_NAME`.
        /// </summary>
        private DataRequest Request(string procedure, string name, object value, DataRequest.datatype type)
        {
            DataRequest dr = new DataRequest(_Provider);
            dr.RequestCommandType = CommandType.StoredProcedure;
            dr.RequestCommand = procedure;
            dr.AddParameter(name, value, type);
            return dr;
        }

        /// <summary>
        /// Calls a helper method by name, resolved at run time against whichever helper type the
        /// constructor picked. A name that helper lacks fails only when the call is made, not at
        /// compile time.
        /// </summary>
        private object Run(string method, params object[] args)
        {
            return NewLateBinding.LateGet(_Helper, null, method, args, null, null, null);
        }

        public string GetTableDescription(int TableNo)
        {
            DataRequest dr = Request("SEL_TABLEDESC_MMTABLEDEF", "TABLENO", TableNo, DataRequest.datatype.Integer);
            return Conversions.ToString(Run("ExecuteAndReadString", dr, "TABLE_NAME"));
        }

        public string GetTimePeriod(int Table_No)
        {
            DataRequest dr = Request("SEL_TIMEPERIOD_MMTABLEDEF", "TABLENO", Table_No, DataRequest.datatype.Integer);
            return Conversions.ToString(Run("ExecuteAndReadString", dr, "TIME_PERIOD"));
        }

        public string GetSynopsis(int TableNo)
        {
            DataRequest dr = Request("SEL_SYNOPSIS_MMTABLEDEF", "TABLENO", TableNo, DataRequest.datatype.Integer);
            return Conversions.ToString(Run("ExecuteAndReadString", dr, "SYNOPSIS"));
        }

        public IDataReader SEL_DATA_FROM_MMCOLUMNDEF(int tabNo, string ColumnName)
        {
            DataRequest dr = Request("SEL_DATA_FROM_MMCOLUMNDEF", "TABLENO", tabNo, DataRequest.datatype.Integer);
            dr.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.dtString);
            // The reader comes back open and this method does not close it, so the caller owns it
            // and must close it.
            return (IDataReader)Run("ExecuteReader", dr);
        }

        public DataTable SelectEditTypeAndStatus(int tableno)
        {
            return (DataTable)Run("ExecuteDataTable", Request("SEL_EDITTYPE_STATUS_MMTABLEDEF", "TABLENO", tableno, DataRequest.datatype.Integer));
        }

        public DataTable SelectOwnedBy(int nodeno)
        {
            return (DataTable)Run("ExecuteDataTable", Request("SEL_OWNEDBY_MMNODES", "NODE_NUM", nodeno, DataRequest.datatype.Integer));
        }

        public DataTable GetAllColumnsDefinitionForTable(int TableNo)
        {
            return (DataTable)Run("ExecuteDataTable", Request("SEL_ALL_MMCOLUMNDEF_FOR_TABLE", "TABLENO", TableNo, DataRequest.datatype.Integer));
        }
    }
}
