// Test helper: the playback file of a small bank run, written by PlaybackFile. Customer 1 comes in, waits, is served by
// the Teller and leaves; customer 2 waits in the queue at the end; customer 3, a copy of 2, stays in the lobby a while
// and then walks from the entrance to the exit. Times 0, 5, 10, 15.
namespace ELDENIA.Arena.SimanDataProvider.Tests
{
    /// <summary>
    /// The header values go in the order the read test checks them back: MaxEntities 100,
    /// BaseTimeUnits 2, BaseTimeUnitsPerHour 60, HoursPerDay 24, StartDateTime 45000.5,
    /// MaxReplications 2. In text each value is followed by its label line. Tables writes no
    /// events, so tests that need their own event stream start from it and append events.
    /// </summary>
    public static class BankPlayback
    {
        public static PlaybackFile Tables(bool binary, int version)
        {
            PlaybackFile f = new PlaybackFile(binary, version);
            f.Int(100).Label("MaxEntities").Int(2).Label("BaseTimeUnits").Dbl(60).Label("BaseTimeUnitsPerHour")
             .Dbl(24).Label("HoursPerDay").Dbl(45000.5).Label("StartDateTime").Int(2).Label("MaxReplications");
            // Heading lines that the reader skips in text. Binary files get nothing here.
            f.Lines(3);
            // Table numbers its items from 1, so picture 1 is Picture.Customer and picture 2 is
            // Picture.Report.
            f.Table("Pictures", 2, (t, i) => t.Str(i == 1 ? "Picture.Customer" : "Picture.Report"));
            f.Table("Queues", 1, (t, i) => t.Str("Teller.Queue"));
            f.Table("Storages", 1, (t, i) => t.Str("Lobby"));
            f.Table("Resources", 1, (t, i) => t.Int(1).Str("Teller").Int(1).Str("Lunch"));
            f.Table("Stations", 2, (t, i) => t.Str(i == 1 ? "Entrance" : "Exit"));
            f.Table("Intersections", 2, (t, i) => t.Str("I" + i));
            f.Table("NetworkLinks", 1, (t, i) => t.Int(1).Int(2).Str("L1"));
            f.Table("SegmentSets", 1, (t, i) => t.Int(1).Int(0).Str("Belt").Int(1).Int(2).Int(10).Str("s"));
            f.Table("Networks", 1, (t, i) => t.Int(1).Str("Net").Int(1).Int(1).Str("t"));
            f.Table("Conveyors", 1, (t, i) => t.Int(1).Str("Conv"));
            f.Table("DistanceSets", 1, (t, i) => t.Int(1).Str("Dist").Int(1).Int(2).Int(20).Str("d"));
            f.Table("Transporters", 1, (t, i) => t.Int(0).Int(1).Int(2).Str("Cart"));
            // The key is written as 4+i and i-1. Item 1 becomes key (5,0), "NQ(Teller.Queue)", and
            // item 2 becomes (6,1), "Customer name". The read test looks the expressions up by
            // these keys. Lines(1) adds a text-only line between the key and the names.
            f.Table("StatusExpressions", 2, (t, i) => t.Int(4 + i).Int(i - 1).Lines(1).Str(i == 1 ? "NQ Teller" : "Label").Str(i == 1 ? "NQ(Teller.Queue)" : "Customer name"));
            // Only version 559 and later carry this table, so a 558 file reads back with an empty
            // EntityTypeTable.
            if (version >= 559)
                f.Table("EntityTypes", 1, (t, i) => t.Str("Customer"));
            return f;
        }

        /// <summary>
        /// Write appends the run to the tables: a short initial part, then the body up to time 15.
        /// Version 558 leaves out the "Ann" StatusEvent, so its file reads back one body event
        /// short (20 instead of 21).
        /// </summary>
        public static PlaybackFile Write(bool binary, int version)
        {
            PlaybackFile f = Tables(binary, version);
            // Version 559 gives SetAttribute a third int and StatusEvent a second int. The read
            // tests get EntityType 1 from the former, and 0 when it is absent in 558.
            bool v559 = version >= 559;
            f.Lines(3);
            // The read test expects this InitResourceEvent as the only event in the initial batch.
            // The Marker after it separates that batch from the body events.
            f.Event(23, "InitResourceEvent", e => e.Int(1).Int(-1));
            f.Event(12, "Marker", e => e.Int(0));
            f.Lines(3);
            f.Event(1, "SetAttribute", e => { e.Int(1).Int(1); if (v559) e.Int(1); });
            f.Event(9, "Station", e => e.Int(1).Int(1).Int(0).Int(0));
            f.Event(3, "InsertInQueue", e => e.Int(1).Int(1).Int(1));
            // The first double is read back as the event's TNow. The last TimeAdvance gives 15,
            // the time the replay tests wait for.
            f.Event(0, "TimeAdvance", e => e.Dbl(5).Dbl(5));
            f.Event(4, "RemoveFromQueue", e => e.Int(1).Int(1));
            f.Event(8, "ChgResourceEntity", e => e.Int(1).Int(1).Int(1));
            f.Event(7, "ChgResourceState", e => e.Int(1).Int(-2));
            f.Event(2, "StatusEvent", e => { e.Int(5); if (v559) e.Int(0); e.Dbl(0).Int(0).Dbl(5); });
            f.Event(1, "SetAttribute", e => { e.Int(2).Int(2); if (v559) e.Int(1); });
            f.Event(3, "InsertInQueue", e => e.Int(2).Int(1).Int(1));
            // This is the only string-valued status. It shows as "Label=Ann@5" in the final
            // snapshot.
            if (v559)
                f.Event(2, "StatusEvent", e => e.Int(6).Int(1).Str("Ann").Int(1).Dbl(5));
            f.Event(0, "TimeAdvance", e => e.Dbl(10).Dbl(5));
            f.Event(8, "ChgResourceEntity", e => e.Int(1).Int(1).Int(0));
            f.Event(7, "ChgResourceState", e => e.Int(1).Int(-1));
            f.Event(20, "DisposeEntity", e => e.Int(1));
            f.Event(29, "CopyPicture", e => e.Int(2).Int(3));
            f.Event(5, "InsertInStorage", e => e.Int(3).Int(1));
            f.Event(0, "TimeAdvance", e => e.Dbl(15).Dbl(5));
            f.Event(6, "RemoveFromStorage", e => e.Int(3).Int(1));
            // Customer 3 is sent from station 1 to station 2 with 2 as its double. The final
            // snapshot shows it as "P:Entrance>Exit/2".
            f.Event(10, "Transfer", e => e.Int(3).Int(1).Int(2).Dbl(2).Int(0).Int(0).Int(0).Int(15).Dbl(0));
            // Status 5 gets value 1 at time 15, which the snapshot shows as "NQ Teller=1@15". In a
            // 558 file the value 1 and the earlier 0 are the only status values.
            f.Event(2, "StatusEvent", e => { e.Int(5); if (v559) e.Int(0); e.Dbl(1).Int(0).Dbl(15); });
            f.Event(12, "Marker", e => e.Int(0));
            return f;
        }
    }
}
