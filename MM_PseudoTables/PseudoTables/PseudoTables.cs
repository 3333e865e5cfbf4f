using System;
using System.Data;
using Microsoft.VisualBasic;
using MM_CommonFunctions;
using MM_DataRequest;

namespace MM_PseudoTables
{
    public partial class PseudoTables : System.IDisposable
    {
        /// <summary>
        /// Writes one cell of a sub-grid through a stored procedure, identified by table number,
        /// row id, time period and column name. All five values are passed as strings, so the
        /// procedure must convert the value to the column's type.
        /// </summary>
        public int UPDATE_SUBGRID(string tableno, string id, string tp, string ColName, string ColValue)
        {
            MM_DataRequest.DataRequest dr = new MM_DataRequest.DataRequest(_Provider);
            dr.RequestCommandType = CommandType.StoredProcedure;
            dr.RequestCommand = "UPD_SUBGRID_MMDATA";
            dr.AddParameter("TABLENO", tableno, DataRequest.datatype.dtString);
            dr.AddParameter("ID", id, DataRequest.datatype.dtString);
            dr.AddParameter("TIMEPERIOD", tp, DataRequest.datatype.dtString);
            dr.AddParameter("COLNAME", ColName, DataRequest.datatype.dtString);
            dr.AddParameter("COLVALUE", ColValue, DataRequest.datatype.dtString);

            // Late-bound call: _Helper must expose ExecuteNonQuery taking the request, and a
            // missing member fails only at run time.
            // Conversions.ToInteger throws if the result cannot be converted to an integer.
            return Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(
                _Helper, null, "ExecuteNonQuery", new object[] { dr }, null, null, null));
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
