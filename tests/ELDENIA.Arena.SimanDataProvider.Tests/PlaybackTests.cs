/*
 * Writes playback files with BankPlayback and PlaybackFile into a temporary directory owned by
 * each test instance. Some tests parse them with PBFReader; others replay them with
 * SimanPBFInterpreter on its time engine. Replay results are compared as Snapshot strings of
 * RuntimeState, recorded after each event through the history's SmEventDone. This lets undo, redo
 * and restart be checked step by step against those strings. ShowAll and WaitFor are also used by
 * LiveRunTests. Replays wait for TNOW and History.AllDone before they assert, and Dispose deletes
 * the directory with every file saved in it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace ELDENIA.Arena.SimanDataProvider.Tests
{
    public class PlaybackTests : IDisposable
    {
        /// <summary>
        /// xUnit creates one instance per test, so each test writes into its own directory.
        /// </summary>
        private readonly string m_dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "sdp-tests-" + Guid.NewGuid().ToString("N"));

        public PlaybackTests()
        {
            Directory.CreateDirectory(m_dir);
        }

        public void Dispose()
        {
            // The recursive delete also removes every .pbf file the test saved.
            Directory.Delete(m_dir, true);
        }

        private string Save(PlaybackFile file)
        {
            // Each file gets a unique name, so one test may save several files.
            string path = System.IO.Path.Combine(m_dir, Guid.NewGuid().ToString("N") + ".pbf");
            file.Save(path);
            return path;
        }

        /// <summary>What the animation binds to: 018 unfilters the objects it shows and adds the routes it draws when
        /// replication 1 begins.</summary>
        internal static void ShowAll(SimulationEngine engine)
        {
            // The handler is attached before Start but acts only when Replication is 1.
            engine.State.ReplicationChanged += (s, e) =>
            {
                if (engine.State.Replication != 1) return;
                foreach (Queue q in engine.State.Queues.Values) q.Filtered = false;
                foreach (Storage st in engine.State.Storages.Values) st.Filtered = false;
                foreach (Resource r in engine.State.Resources.Values) r.Filtered = false;
                foreach (Station st in engine.State.Stations.Values) st.Filtered = false;
                // The route joins stations 1 and 2, which are Entrance and Exit in BankPlayback.
                // This is the path a Transfer takes in the snapshots.
                Path route = new Path(engine.State.Stations[1], engine.State.Stations[2], PathType.Route);
                route.Filtered = false;
                engine.State.Paths.Add(route);
            };
        }

        /// <summary>
        /// The condition is checked before the deadline, so a condition that already holds never
        /// fails. Otherwise it is polled every 10 ms for up to 30 s.
        /// </summary>
        internal static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.Now.AddSeconds(30);
            while (!condition())
            {
                Assert.True(DateTime.Now < end, "timed out");
                Thread.Sleep(10);
            }
        }

        /// <summary>
        /// The visible state: the clock, each entity with its picture, type, queue, seize area, storage and path, the
        /// resources and the status values. An entity with no picture, type or container is left out (undoing the SetAttribute
        /// that created it leaves it blank in the table).
        /// </summary>
        internal static string Snapshot(RuntimeState s)
        {
            var parts = new List<string> { "t=" + s.TNOW };
            foreach (var e in s.Entities.OrderBy(p => p.Key))
            {
                var names = new List<string>();
                // A queue entry carries the entity's position, counted from 0, so the head of the
                // queue is "Q:Teller.Queue#0".
                foreach (Queue q in s.Queues.Values) if (q.IndexOf(e.Value) >= 0) names.Add("Q:" + q.Name + "#" + q.IndexOf(e.Value));
                foreach (Resource r in s.Resources.Values) if (r.Seize.IndexOf(e.Value) >= 0) names.Add("R:" + r.Name);
                foreach (Storage st in s.Storages.Values) if (st.IndexOf(e.Value) >= 0) names.Add("S:" + st.Name);
                if (e.Value.Path != null) names.Add("P:" + e.Value.Path.BeginStation.Name + ">" + e.Value.Path.EndStation.Name + "/" + e.Value.Duration);
                if (e.Value.Value == null && e.Value.EntityType == null && names.Count == 0 && e.Value.LastContainer == null) continue;
                // Example: "e3=Picture.Report/Customer[P:Entrance>Exit/2]" is the entity's key,
                // its value, its type and then its containers.
                parts.Add(string.Format("e{0}={1}/{2}[{3}]", e.Key, e.Value.Value, e.Value.EntityType, string.Join(",", names)));
            }
            foreach (var r in s.Resources) parts.Add("r" + r.Key + "=" + r.Value.State.Name);
            // A status shows as name=value@time, for example "NQ Teller=1@15".
            foreach (var x in s.StatusExpressions) parts.Add(x.Value.Name + "=" + x.Value.Value + "@" + x.Value.TNow);
            return string.Join(" ", parts);
        }

        /// <summary>
        /// The same content written as text and as binary must read back the same.
        /// </summary>
        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void ReadsPlaybackFile(bool binary)
        {
            PBFReader reader = new PBFReader();
            reader.Load(Save(BankPlayback.Write(binary, 559)));

            Assert.True(reader.IsLoaded);
            Assert.Equal(559, reader.DocumentVersion);
            PBFHeader h = reader.Initials.Header;
            Assert.Equal(new object[] { 100, 2, 60.0, 24.0, 45000.5, 2 }, new object[] { h.MaxEntities, h.BaseTimeUnits, h.BaseTimeUnitsPerHour, h.HoursPerDay, h.StartDateTime, h.MaxReplications });
            Tables t = reader.Initials.Tables;
            Assert.Equal(new[] { "Picture.Customer", "Picture.Report" }, t.PictureTable.Select(p => p.Name));
            Assert.Equal("Teller.Queue", t.QueueTable.Single());
            Assert.Equal("Lobby", t.StorageTable.Single());
            Assert.Equal("Lunch", t.ResourceTable.Single().CustomStates.Single().Name);
            Assert.Equal(new[] { "Entrance", "Exit" }, t.StationTable.Select(p => p.Name));
            Assert.Equal(2, t.IntersectionTable.Count);
            Assert.Equal(2, t.NetworkLinkTable.Single().EndIntx);
            Assert.Equal(10, t.SegmentSetTable.Single().Segments.Single().Length);
            Assert.Equal("Net", t.NetworkTable.Single().Name);
            Assert.Equal("Conv", t.ConveyorTable.Single().Name);
            Assert.Equal(20, t.DistanceSetTable.Single().Distances.Single().Length);
            Assert.Equal(2, t.TransporterTable.Single().NumUnits);
            // The keys come from BankPlayback writing 4+i and i-1 for item i.
            Assert.Equal("NQ(Teller.Queue)", t.StatusExprTable[new StatusExprTableKey(5, 0)].Expression);
            Assert.Equal("Customer name", t.StatusExprTable[new StatusExprTableKey(6, 1)].Expression);
            Assert.Equal("Customer", t.EntityTypeTable.Single().Name);

            Assert.IsType<InitResourceEvent>(reader.Initials.Batch.Single());
            // The first body event is a SetAttribute, whose third int gives the entity type 1.
            Assert.Equal(21, reader.BodyEvents.Count);
            Assert.Equal(1, ((SetAttributeEvent)reader.BodyEvents[0]).EntityType);
            Assert.Equal("Ann", reader.BodyEvents.OfType<StatusEvent>().Single(e => e.ObjId == 6).Value);
            Assert.Equal(15.0, reader.BodyEvents.OfType<TimeAdvanceEvent>().Last().TNow);
        }

        [Fact]
        public void OlderVersionHasNoEntityTypesAndPlainStatusValues()
        {
            PBFReader reader = new PBFReader();
            reader.Load(Save(BankPlayback.Write(true, 558)));

            Assert.Equal(558, reader.DocumentVersion);
            Assert.Empty(reader.Initials.Tables.EntityTypeTable);
            // Without the version 559 field, EntityType stays 0.
            Assert.All(reader.BodyEvents.OfType<SetAttributeEvent>(), e => Assert.Equal(0, e.EntityType));
            // The two StatusEvents give 0 and 1 as plain doubles; the "Ann" status is not in this
            // file.
            Assert.Equal(new object[] { 0.0, 1.0 }, reader.BodyEvents.OfType<StatusEvent>().Select(e => e.Value));
            Assert.Equal(20, reader.BodyEvents.Count);
        }

        [Fact]
        public void ReplaysPlaybackFileOnTheTimeEngine()
        {
            using (SimanPBFInterpreter engine = new SimanPBFInterpreter(Save(BankPlayback.Write(false, 559))))
            {
                var modes = new List<RunMode>();
                int replications = 0, added = 0;
                engine.RunModeChanged += (s, e) => modes.Add(engine.RunMode);
                engine.State.ReplicationChanged += (s, e) => replications++;
                engine.State.Entities.ObjectChanged += (s, e) => { if (e.ChangeType == ObjectChangeType.Added) added++; };
                ShowAll(engine);
                // At 100 time units per frame, the whole 15-unit run passes within the first
                // frames.
                engine.Properties.TimeUnitsPerFrame = 100;
                Assert.Equal(EngineTimeUnits.Minutes, engine.Properties.BaseTimeUnits);
                Assert.Equal(2, engine.Properties.NumberOfReplications);

                engine.Start();
                WaitFor(() => engine.State.TNOW == 15 && engine.State.History.AllDone);
                // Customer 1 has been disposed and leaves no trace. Customer 2 heads the queue,
                // customer 3 is on the route, and the Teller is idle again.
                const string final = "t=15 e2=Picture.Report/Customer[Q:Teller.Queue#0] e3=Picture.Report/Customer[P:Entrance>Exit/2] r1=Idle NQ Teller=1@15 Label=Ann@5";
                Assert.Equal(final, Snapshot(engine.State));
                Assert.Equal(1, engine.State.Replication);
                // One Added change is counted for each of the three customers.
                Assert.Equal(3, added);

                // Pause and Start change only the run mode; the state must stay the same.
                engine.Pause();
                Assert.Equal(RunMode.Paused, engine.RunMode);
                engine.Start();
                Assert.Equal(RunMode.Running, engine.RunMode);
                Assert.Equal(final, Snapshot(engine.State));
                engine.Stop();
                Assert.Equal(RunMode.Stopped, engine.RunMode);

                // Starting again after a stop rebuilds the state and replays from the beginning.
                engine.Start();
                // A second ReplicationChanged comes only from the rebuild after the restart. The
                // test waits for it, and for the replay to finish again, before comparing.
                WaitFor(() => replications == 2 && engine.State.TNOW == 15 && engine.State.History.AllDone);
                Assert.Equal(final, Snapshot(engine.State));
                engine.Stop();
                // Each Start from Stopped passes through PreRun, and a Start from Paused does not.
                Assert.Equal("PreRun Running Paused Running Stopped PreRun Running Stopped", string.Join(" ", modes));
            }
        }

        [Fact]
        public void UndoesAndRedoesEachEventThroughTheHistory()
        {
            using (SimanPBFInterpreter engine = new SimanPBFInterpreter(Save(BankPlayback.Write(true, 559))))
            {
                ShowAll(engine);
                var done = new List<string>();
                // One snapshot is taken after each event's Do, in the order the events were done.
                engine.State.History.SmEventDone += (s, e) => done.Add(Snapshot(engine.State));
                engine.Properties.TimeUnitsPerFrame = 100;
                engine.Start();
                WaitFor(() => engine.State.TNOW == 15 && engine.State.History.AllDone);
                engine.Pause();
                Assert.Equal(22, done.Count);

                // Each undo gives back the state before that event's Do, newest first.
                int undone = 0;
                engine.State.History.SmEventUndone += (s, e) => undone++;
                // Undoing the event recorded at index k must give back snapshot k-1. The first
                // Undo therefore undoes the 22nd event and should leave done[20].
                for (int i = done.Count - 2; i >= 0; i--)
                {
                    Assert.True(engine.State.History.Undo(engine));
                    Assert.Equal(done[i], Snapshot(engine.State));
                }
                // The last Undo reverses the first event and gives back the state before any
                // event.
                Assert.True(engine.State.History.Undo(engine));
                Assert.Equal("t=0 r1=Undefined NQ Teller=0@0 Label=0@0", Snapshot(engine.State));
                // Undo returns false once nothing is left to undo.
                Assert.False(engine.State.History.Undo(engine));
                Assert.Equal(22, undone);

                // DoAll redoes every undone event, returning to the final snapshot.
                Assert.True(engine.State.History.DoAll(engine));
                Assert.Equal(done.Last(), Snapshot(engine.State));
                engine.Stop();
            }
        }

        [Fact]
        public void UndoOfEventsOnObjectsTheAnimationHidesChangesNothing()
        {
            // Nothing is unfiltered: the events' Do changes nothing, and neither may their Undo.
            using (SimanPBFInterpreter engine = new SimanPBFInterpreter(Save(BankPlayback.Write(true, 559))))
            {
                var done = new List<string>();
                engine.State.History.SmEventDone += (s, e) => done.Add(Snapshot(engine.State));
                engine.Properties.TimeUnitsPerFrame = 100;
                engine.Start();
                WaitFor(() => engine.State.TNOW == 15 && engine.State.History.AllDone);
                engine.Pause();
                // The snapshots are compared as in the test above, but with every object filtered.
                for (int i = done.Count - 2; i >= 0; i--)
                {
                    Assert.True(engine.State.History.Undo(engine));
                    Assert.Equal(done[i], Snapshot(engine.State));
                }
                engine.Stop();
            }
        }

        [Fact]
        public void CarriedArrivalMovesTheCarrierAndUndoMovesItBack()
        {
            // Cart unit 1, parked at the entrance, brings customer 1 to the exit; customer 2 arrives there on the belt.
            PlaybackFile f = BankPlayback.Tables(true, 559);
            // As in BankPlayback, a Marker separates the initial batch from the body events.
            f.Event(12, "Marker", e => e.Int(0));
            f.Event(1, "SetAttribute", e => e.Int(1).Int(1).Int(1));
            f.Event(1, "SetAttribute", e => e.Int(2).Int(1).Int(1));
            f.Event(9, "Station", e => e.Int(1).Int(2).Int(1).Int(1));
            f.Event(9, "Station", e => e.Int(2).Int(2).Int(-1).Int(1));
            f.Event(0, "TimeAdvance", e => e.Dbl(5).Dbl(5));
            f.Event(12, "Marker", e => e.Int(0));
            using (SimanPBFInterpreter engine = new SimanPBFInterpreter(Save(f)))
            {
                ShowAll(engine);
                // The cart is parked as an InitTransporter event (not in playback files) parks it.
                engine.State.ReplicationChanged += (s, e) => engine.State.Transporters[1].Units[1].AddContainer(engine.State.Stations[1].Parking, -1);
                engine.Properties.TimeUnitsPerFrame = 100;
                engine.Start();
                WaitFor(() => engine.State.TNOW == 5 && engine.State.History.AllDone);
                engine.Pause();
                TransporterUnit cart = engine.State.Transporters[1].Units[1];
                Station entrance = engine.State.Stations[1], exit = engine.State.Stations[2];
                SegmentLink belt = engine.State.Conveyors[1].Segment.Links[1];
                Assert.Same(exit.Parking, cart.LastContainer);
                Assert.Equal(-1, entrance.Parking.IndexOf(cart));
                Assert.Same(belt, engine.State.Entities[2].LastContainer);

                // Back over the time advance and the belt arrival, then over the cart's arrival.
                Assert.True(engine.State.History.Undo(engine) && engine.State.History.Undo(engine));
                Assert.Null(engine.State.Entities[2].LastContainer);
                // The third Undo reverses customer 1's arrival, which moves the cart back from the
                // exit to the entrance.
                Assert.True(engine.State.History.Undo(engine));
                Assert.Same(entrance.Parking, cart.LastContainer);
                Assert.Equal(-1, exit.Parking.IndexOf(cart));
                engine.Stop();
            }
        }

        /// <summary>
        /// The subclass can reach m_timeEngine. It records each tick as old..new time, followed by
        /// TNOW after that tick's events.
        /// </summary>
        private class WindowRecorder : SimanPBFInterpreter
        {
            public readonly List<string> Windows = new List<string>();

            public WindowRecorder(string file) : base(file)
            {
                // The handler is attached in the constructor, before Start, so the first tick
                // (-1..0) is recorded too.
                m_timeEngine.TimeEvent += (s, a) => Windows.Add(a.OldTime + ".." + a.Time + ":" + State.TNOW);
            }
        }

        [Fact]
        public void EachTickReplaysTheBodyEventsOfItsTimeWindow()
        {
            using (WindowRecorder engine = new WindowRecorder(Save(BankPlayback.Write(true, 559))))
            {
                // Five time units per frame make each window 5 units wide.
                engine.Properties.TimeUnitsPerFrame = 5;
                engine.Start();
                // The advance to 5 is not applied in window 0..5, where TNOW stays 0. It is
                // applied in window 5..10.
                WaitFor(() => engine.Windows.Count >= 5);
                engine.Stop();
                // An advance to exactly the end of a window belongs to the next window.
                Assert.Equal(new[] { "-1..0:0", "0..5:0", "5..10:5", "10..15:10", "15..20:15" }, engine.Windows.Take(5));
            }
        }

        [Fact]
        public void StatusOfAnUnknownExpressionStopsTheReplay()
        {
            PlaybackFile f = BankPlayback.Tables(true, 559);
            f.Event(12, "Marker", e => e.Int(0));
            f.Event(0, "TimeAdvance", e => e.Dbl(5).Dbl(5));
            // Status 99 has no entry in the StatusExpressions table.
            f.Event(2, "StatusEvent", e => e.Int(99).Int(0).Dbl(3).Int(0).Dbl(5));
            f.Event(0, "TimeAdvance", e => e.Dbl(6).Dbl(1));
            f.Event(12, "Marker", e => e.Int(0));
            using (SimanPBFInterpreter engine = new SimanPBFInterpreter(Save(f)))
            {
                engine.Properties.TimeUnitsPerFrame = 100;
                engine.Start();
                WaitFor(() => engine.RunMode == RunMode.Stopped);
                // The advance to 5 was applied, and the replay stopped before the advance to 6, so
                // not every event is done.
                Assert.Equal(5, engine.State.TNOW);
                Assert.False(engine.State.History.AllDone);
            }
        }

        [Fact]
        public void UnknownEventCodeReadsOnlyTheCode()
        {
            // The stream holds code 11 followed by an int 0, then 7.0 and 1.0. The first
            // ParseEvent returns null and reads only the code. The 0 is then read as the next
            // event's code, TimeAdvance, and 7.0 becomes its TNow.
            MemoryStream ms = new MemoryStream();
            BinaryWriter w = new BinaryWriter(ms);
            w.Write(11); w.Write(0); w.Write(7.0); w.Write(1.0);
            ms.Position = 0;
            PbkBinary data = new PbkBinary(new BinaryReader(ms));

            Assert.Null(SmEvent.ParseEvent(data));
            Assert.Equal(7.0, ((TimeAdvanceEvent)SmEvent.ParseEvent(data)).TNow);
        }

        [Fact]
        public void DuplicateStatusExpressionKeyAbortsTheLoadWithAReport()
        {
            // This header is written by hand: six header values, then a count of 0 for each of the
            // 12 tables from Pictures through Transporters. Both status expressions then use key
            // (5,0).
            PlaybackFile f = new PlaybackFile(true, 559);
            f.Int(1).Int(2).Dbl(60).Dbl(24).Dbl(0).Int(1);
            for (int i = 0; i < 12; i++) f.Int(0);
            f.Table("StatusExpressions", 2, (t, i) => t.Int(5).Int(0).Str("NQ").Str("NQ(Q)"));
            string path = Save(f);

            // The reader shows the parse error in a message box; close it when it comes up.
            int reports = 0;
            // A System.Windows.Forms.Timer ticks on this thread's message loop, which the modal
            // message box runs while Load waits.
            System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 100 };
            closer.Tick += (s, e) => { foreach (Form form in Application.OpenForms.Cast<Form>().Where(x => x.Modal).ToList()) { reports++; form.Close(); } };
            closer.Start();
            PBFReader reader = new PBFReader();
            reader.Load(path);
            closer.Stop();

            // The load still completes. It keeps one of the two status expressions, reports the
            // error once and reads no events.
            Assert.True(reader.IsLoaded);
            Assert.Equal(1, reports);
            Assert.Single(reader.Initials.Tables.StatusExprTable);
            Assert.Empty(reader.Initials.Batch);
        }
    }
}
