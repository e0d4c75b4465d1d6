/*
 * Runs diagnostic queries against the SQLite database held in `db` and keeps each result in a
 * field of this class. Every query method calls OpenDb, runs its SQL, builds a fresh list or
 * DataSet and returns true. On any exception it logs the method name and message through AddError,
 * clears dbOk and returns false, so callers should check the return value before reading the
 * matching field. The small classes at the end carry single rows or counters, using null or -1 for
 * values that were never read.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.Data.SQLite;
using EVBETIX_xbk_Analyzer.Properties;

namespace EVBETIX_xbk_Analyzer
{
  internal partial class Sqlite : IDisposable
  {
    /// <summary>
    /// Finds XentaIO modules that share an Index value under the same parent: rows are grouped by
    /// ParentId and IntValue, and HAVING cnt &gt; 1 keeps only groups with two or more members. For
    /// example, two modules under one parent that both have Index 3 give one row with IntValue 3.
    /// Path is not aggregated, so SQLite takes it from one row of that group.
    /// </summary>
    public bool QueryXentaIOIndexCount()
    {
      try
      {
        OpenDb();
        var sqlText =
          @"SELECT COUNT(*) AS cnt, ObjectInstancePath.Path ObjectInstance_Path, ObjectInstance.Name ObjectInstance_Name, ObjectInstance.DESCR ObjectInstance_DESCR, PropertyInstance.IntValue PropertyInstance_IntValue FROM PropertyInstance
        INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id
        INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id
        INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name
WHERE  ObjectInstance.TypeName LIKE 'lon%.iomodule.XentaIOModule'
        AND PropertyInstance.Name = 'Index'
GROUP BY ObjectInstance.ParentId, PropertyInstance.IntValue
HAVING cnt > 1";
        var command = new SQLiteCommand(sqlText, db);
        command.Connection = db;
        var reader = command.ExecuteReader();
        // The list is replaced on every call, so it holds only the latest run; if reading fails
        // partway, it keeps the rows added so far while the method returns false.
        xentaIOIndexCount = new List<EvbetixPropertyDb>();
        while (reader.Read())
        {
          // `as long?` gives null for a NULL column, so IntValue stays null rather than throwing.
          var intValue = reader["PropertyInstance_IntValue"] as long?;
          var path = reader["ObjectInstance_Path"] as string;
          var p = new EvbetixPropertyDb();
          p.Path = path;
          p.IntValue = intValue;
          xentaIOIndexCount.Add(p);
        }
        return true;
      }
      catch (SQLiteException err)
      {
        AddError("*** QueryXentaIOIndexCount ***\n" + err.Message);
        dbOk = false;
        return false;
      }
      catch (Exception err)
      {
        AddError("*** QueryXentaIOIndexCount ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }
    /// <summary>
    /// Collects the paths of local group accounts that are the subject of at least one binding
    /// whose target object has the network server placeholder type.
    /// </summary>
    public bool QueryGroupInvalidWorkspace()
    {
      try
      {
        OpenDb();
        var sqlText =
          @"SELECT Path FROM ObjectInstancePath
       INNER JOIN ObjectInstance ON ObjectInstancePath.Id = ObjectInstance.Id
WHERE ObjectInstance.TypeName = 'account.LocalGroupAccount'
      AND ObjectInstance.Id IN (SELECT SubjectId FROM BindingEntry INNER JOIN ObjectInstance ON BindingEntry.TargetId = ObjectInstance.Id WHERE ObjectInstance.TypeName = 'system.placeholder.NetworkServer');";
        var command = new SQLiteCommand(sqlText, db);
        command.Connection = db;
        var reader = command.ExecuteReader();
        // Reassigned before reading, so a second call does not append to the previous result.
        groupInvalidWorkspace = new List<string>();
        while (reader.Read())
        {
          string path = reader.GetString(0);
          groupInvalidWorkspace.Add(path);
        }
        return true;
      }
      catch (SQLiteException err)
      {
        AddError("*** QueryGroupInvalidWorkspace ***\n" + err.Message);
        dbOk = false;
        return false;
      }
      catch (Exception err)
      {
        AddError("*** QueryGroupInvalidWorkspace ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }
    /// <summary>
    /// The SQL returns every text-value filter object, and the narrowing happens in C#: only rows
    /// whose string value is exactly `..\` are kept. The match is ordinal and case-sensitive, and a
    /// NULL value never matches.
    /// </summary>
    public bool QueryEventFilterText()
    {
      try
      {
        OpenDb();
        var sqlText =
          @"SELECT PropertyInstance.Id, PropertyInstance.ObjectInstanceId, ObjectInstance.[GUID], ObjectInstancePath.Path AS oip, PropertyInstance.Name, ObjectInstance.TypeName, IntValue, RealValue, StringValue AS sv FROM PropertyInstance 
INNER JOIN ObjectInstance ON PropertyInstance.ObjectInstanceId = ObjectInstance.Id 
INNER JOIN ObjectInstancePath ON ObjectInstance.Id = ObjectInstancePath.Id 
INNER JOIN ObjectType ON ObjectInstance.TypeName = ObjectType.Name 
WHERE ObjectType.Base = 'event.filter.FilterObject'
AND ObjectInstance.TypeName = 'event.filter.expression.TextValue';";
        var command = new SQLiteCommand(sqlText, db);
        command.Connection = db;
        var reader = command.ExecuteReader();
        eventFilterText = new List<EvbetixPropertyDb>();
        while (reader.Read())
        {
          var path = reader["oip"] as string;
          var sv = reader["sv"] as string;
          if (sv == "..\\")
          {
            var p = new EvbetixPropertyDb();
            p.Path = path;
            p.StringValue = sv;
            eventFilterText.Add(p);
          }
        }
        return true;
      }
      catch (SQLiteException err)
      {
        AddError("*** QueryEventFilterText ***\n" + err.Message);
        dbOk = false;
        return false;
      }
      catch (Exception err)
      {
        AddError("*** QueryEventFilterText ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }

    /// <summary>
    /// The limit takes priority over the dates: limit 100 with both dates set returns the newest
    /// 100 rows and ignores the range. With limit 0, the range applies only if both dates differ
    /// from the default DateTime (year 1); if either is left at the default, the whole table is
    /// read. Rows always come newest first.
    /// </summary>
    public bool QueryEvents(long limit = 0, DateTime start = (new DateTime()), DateTime stop = (new DateTime()))
    {
      try
      {
        var limitStr = "";
        var dateRange = "";
        if (limit > 0)
        {
          limitStr = "LIMIT " + limit;
        }
        else if (start.Year != 1 && stop.Year != 1)
        {
          // Both bounds are inclusive and are built as quoted text from
          // Functions.DateTimeToDateTimeEvbetix, so TimeStamp is compared against that formatted
          // string.
          dateRange = "WHERE TimeStamp >= \"" + Functions.DateTimeToDateTimeEvbetix(start) + "\" AND TimeStamp <= \"" + Functions.DateTimeToDateTimeEvbetix(stop) + "\"";
        }
        OpenDb();
        var sqlText = 
          "SELECT * FROM t_7E_2FSystem_2FEvents_2FEventLog_2FEventRecords " + dateRange + " ORDER BY TimeStamp DESC " + limitStr + " ;";
        var adapter = new SQLiteDataAdapter(sqlText, db);
        events = new DataSet();
        // The schema is loaded before the data so that these columns can be switched to string
        // while the table is still empty; a DataColumn's type cannot be changed once it holds
        // rows. If any named column is missing from the table, the indexer returns null, and the
        // resulting exception sends the method to the generic catch.
        adapter.FillSchema(events, SchemaType.Source);
        events.Tables[0].Columns["TimeStamp"].DataType = typeof(string);
        events.Tables[0].Columns["TriggeredTimestamp"].DataType = typeof(string);
        events.Tables[0].Columns["AcknowledgeTime"].DataType = typeof(string);
        events.Tables[0].Columns["TYPEID"].DataType = typeof(string);
        events.Tables[0].Columns["SystemEventId"].DataType = typeof(string);
        events.Tables[0].Columns["SystemAlarmId"].DataType = typeof(string);
        events.Tables[0].Columns["AlarmState"].DataType = typeof(string);
        events.Tables[0].Columns["PreviousAlarmState"].DataType = typeof(string);
        adapter.Fill(events);

        return true;
      }
      catch (SQLiteException err)
      {
        AddError("*** QueryEvents ***\n" + err.Message);
        dbOk = false;
        return false;
      }
      catch (Exception err)
      {
        AddError("*** QueryEvents ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }

    /// <summary>
    /// Reads the record type table in ENUM order. Each entry puts TYPE in PropertyString and the
    /// ENUM value in Count, with Count set to -1 when ENUM is NULL or not an integer.
    /// </summary>
    public bool QueryEventTypes()
    {
      try
      {
        OpenDb();
        var sqlText =
          @"SELECT * FROM ___lsm_recordtypes ORDER BY ENUM ASC;";
        var command = new SQLiteCommand(sqlText, db);
        command.Connection = db;
        var reader = command.ExecuteReader();
        eventTypes = new List<EvbetixPropertyCountDb>();
        while (reader.Read())
        {
          var r = new EvbetixPropertyCountDb();
          r.PropertyString = reader["TYPE"] as string;
          r.Count = (reader["ENUM"] as long?) ?? -1;
          eventTypes.Add(r);
        }
        // The reader is closed only on the success path.
        reader.Close();
        return true;
      }
      catch (SQLiteException err)
      {
        AddError("*** QueryEventTypes ***\n" + err.Message);
        dbOk = false;
        return false;
      }
      catch (Exception err)
      {
        AddError("*** QueryEventTypes ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }

    /// <summary>
    /// Uses the same limit and date-range rules as QueryEvents, but reads a caller-named table. The
    /// result adds two empty text columns, RecordType and Information, to every row.
    /// </summary>
    public bool QueryTrendSamples(string tableName, long limit = 0, DateTime start = (new DateTime()), DateTime stop = (new DateTime())) {
      try {
        var limitStr = "";
        var dateRange = "";
        if (limit > 0) {
          limitStr = "LIMIT " + limit;
        } else if (start.Year != 1 && stop.Year != 1) {
          dateRange = "WHERE TimeStamp >= \"" + Functions.DateTimeToDateTimeEvbetix(start) + "\" AND TimeStamp <= \"" + Functions.DateTimeToDateTimeEvbetix(stop) + "\"";
        }
        OpenDb();
        // Wraps the name in double quotes and doubles any embedded quote, so my"tbl becomes
        // "my""tbl" and is treated as one identifier. A null name is treated as empty.
        var quotedTableName = "\"" + (tableName ?? "").Replace("\"", "\"\"") + "\"";
        var sqlText =
          "SELECT *, '' AS RecordType, '' AS Information FROM " + quotedTableName + " " + dateRange + " ORDER BY TimeStamp DESC " + limitStr + " ;";
        var adapter = new SQLiteDataAdapter(sqlText, db);
        trends = new DataSet();
        adapter.FillSchema(trends, SchemaType.Source);
        // Only TimeStamp is forced to string before Fill; every other column keeps the type
        // reported by FillSchema.
        trends.Tables[0].Columns["TimeStamp"].DataType = typeof(string);
        adapter.Fill(trends);

        return true;
      } catch (SQLiteException err) {
        AddError("*** QueryTrendSamples ***\n" + err.Message);
        dbOk = false;
        return false;
      } catch (Exception err) {
        AddError("*** QueryTrendSamples ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }

    /// <summary>
    /// Runs the same record-type query as QueryEventTypes but stores the result in trendTypes, so
    /// the two lists are filled independently from whatever database OpenDb has open.
    /// </summary>
    public bool QueryTrendSampleTypes()
    {
      try
      {
        OpenDb();
        var sqlText =
          @"SELECT * FROM ___lsm_recordtypes ORDER BY ENUM ASC;";
        var command = new SQLiteCommand(sqlText, db);
        command.Connection = db;
        var reader = command.ExecuteReader();
        trendTypes = new List<EvbetixPropertyCountDb>();
        while (reader.Read())
        {
          var r = new EvbetixPropertyCountDb();
          r.PropertyString = reader["TYPE"] as string;
          r.Count = (reader["ENUM"] as long?) ?? -1;
          trendTypes.Add(r);
        }
        reader.Close();
        return true;
      }
      catch (SQLiteException err)
      {
        AddError("*** QueryTrendSampleTypes ***\n" + err.Message);
        dbOk = false;
        return false;
      }
      catch (Exception err)
      {
        AddError("*** QueryTrendSampleTypes ***\n" + err.Message);
        dbOk = false;
        return false;
      }
    }

  }

  /// <summary>
  /// Row holder whose fields all start null, so a reader can tell unread columns from read ones.
  /// The queries here fill only Path plus either IntValue or StringValue.
  /// </summary>
  public class EvbetixPropertyDb
  {
    public long? Id = null;
    public long? ObjectInstanceId = null;
    public string GUID = null;
    public string Name = null;
    public string Path = null;
    public string TypeName = null;
    public string Base = null;
    public long? IntValue = null;
    public double? RealValue = null;
    public string StringValue = null;
    public string Value = null;
  }
  /// <summary>
  /// Flat row shape whose field names prefix each column with the table it comes from, matching
  /// aliases such as ObjectInstance_Path used in the SQL.
  /// </summary>
  class EvbetixPropertyExtendedDb
  {
    public string ObjectType_Base = null;
    public long? ObjectInstance_Id = null;
    public string ObjectInstance_GUID = null;
    public string ObjectInstance_TypeName = null;
    public string ObjectInstance_Path = null;
    public string ObjectInstance_Name = null;
    public string ObjectInstance_DESCR = null;
    public long? PropertyInstance_Id = null;
    public string PropertyInstance_TypeName = null;
    public string PropertyInstance_Name = null;
    public long? PropertyInstance_IntValue = null;
    public double? PropertyInstance_RealValue = null;
    public string PropertyInstance_StringValue = null;
    public string PropertyInstance_Value = null;
  }
  /// <summary>
  /// Unlike the other fields, Port and Protocol start with fixed string defaults instead of null.
  /// </summary>
  class EvbetixServerDb
  {
    public long? Id = null;
    public long? ObjectInstanceId = null;
    public string ServerName = null;
    public string FullPath = null;
    public string Type = null;
    public string GUID = null;
    public string LiveIdentifier = null;
    public string Address = null;
    public string Port = "4444";
    public string Protocol = "2";
  }
  /// <summary>
  /// Id and IntValue use -1, not null, as the value for "not set".
  /// </summary>
  class EvbetixPortDb
  {
    public long Id = -1;
    public string Name = null;
    public string TypeName = null;
    public long IntValue = -1;
  }
  /// <summary>
  /// Integer state fields use -1 as the value for "not set"; only Id and TransferRate are nullable.
  /// </summary>
  class EvbetixBindDb
  {
    public long? Id = null;
    public string Subject = null;
    public string SubjectProperty = null;
    public string Target = null;
    public string TargetProperty = null;
    public int Locked = -1;
    public int Disabled = -1;
    public int ValidState = -1;
    public int InvalidCode = -1;
    public int TransferState = -1;
    public long? TransferRate = null;
    public double DeltaFilter = -1;
    public int Retransmit = -1;
    public string ForeignReference = null;
  }
  class EvbetixWorkspaceDb
  {
    public long Id = -1;
    public string TypeName = null;
    public string NAME = null;
    public string Path = null;
  }

  /// <summary>
  /// Counters start at zero, so each one only needs to be incremented.
  /// </summary>
  public class EvbetixTrendCountDb
  {
    public long TLog = 0;
    public long TLogSignalTriggered = 0;
    public long TLogChangeOfValue = 0;
    public long TLogMeter = 0;
    public long ManualTLog = 0;
    public long ETLog = 0;
    public long BACnet = 0;
    public long BACnetInterval = 0;
    public long BACnetCOV = 0;
  }
  /// <summary>
  /// In QueryEventTypes and QueryTrendSampleTypes, PropertyString receives the TYPE text and Count
  /// receives the ENUM number, not a tally.
  /// </summary>
  public class EvbetixPropertyCountDb
  {
    public string PropertyString = "";
    public double PropertyReal = 0;
    public long PropertyInt = 0;
    public long Count = 0;
  }

  /// <summary>
  /// One zero-initialised counter per Modbus object kind, following the same pattern as
  /// EvbetixTrendCountDb.
  /// </summary>
  class EvbetixModbusCountDb
  {
    public long ModbusPoint = 0;
    public long ModbusValue = 0;
    public long ModbusRTUNetwork = 0;
    public long ModbusRTUSlave = 0;
    public long ModbusTCPNetwork = 0;
    public long ModbusTCPDevice = 0;
    public long ModbusTCPGateway = 0;
    public long ModbusSlaveDevice = 0;
    public long ModbusRTUInterface = 0;
    public long ModbusTCPInterface = 0;
  }
  /// <summary>
  /// Ids and addressing values are nullable so that missing values stay null, while LonVersion
  /// defaults to 0.
  /// </summary>
  class LonWorksDeviceDb
  {
    public long? Id = null;
    public long? ObjectInstanceId = null;
    public string Path = null;
    public int LonVersion = 0;
    public string Neuron = null;
    public long? Subnet = null;
    public long? Node = null;
  }

  /// <summary>
  /// TimeOfUpgrade is nullable, so an entry can exist without a known upgrade time.
  /// </summary>
  public class UpgradeHistory
  {
    public string FromVersion = null;
    public string ToVersion = null;
    public DateTime? TimeOfUpgrade = null;
  }

}
