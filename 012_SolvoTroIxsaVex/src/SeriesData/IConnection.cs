/*
 * Data-source connection contract: connection and select strings; open, close, refresh and
 * connected-state checks; and per-field existence and numeric-type tests that take field sources
 * as object.
 */
using System;

namespace SolvoTro.IxsaVex.SeriesData
{
    [CLSCompliant(true)]
    public interface IConnection
    {
        string ConnectionString { get;set;}

        string SelectString { get;set;}

        void OpenConnection();

        void CloseConnection();

        void RefreshConnection();

        bool IsConnected();

        bool DoesFieldSourceExist(object fieldSource);

        bool IsNumberType(object fieldSource);

    }
}
