/*
 * Runs the model live through ArenaEngine and checks the stream of status, replication, entity and
 * clock events it raises. The constructor makes sure the main window and the service manager exist
 * first. Each test attaches its handlers and the shared ShowAll before Start, then polls with
 * WaitFor, both taken from PlaybackTests. One test checks a two-replication run: the order of its
 * events, the agreement of its final state and the pacing of the clock. The other pauses, resumes
 * and stops a long run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using Xunit;

namespace ELDENIA.Arena.SimanDataProvider.Tests
{
    public class LiveRunTests
    {
        /// <summary>
        /// xUnit builds a new instance before each test. Reading MainWindow.Form here shows the
        /// window on its own UI thread the first time and initializes the CServiceManager
        /// singleton, so every engine is created after both exist.
        /// </summary>
        public LiveRunTests()
        {
            // The simulation program runs: its stand-in is loaded, and the shell's main window is up.
            Assembly.Load("ArenaApplication");
            Assert.NotNull(MainWindow.Form);
        }

        [Fact]
        public void RunsTheModelLiveWithItsEventsOverTheChannel()
        {
            ArenaObject arena = ArenaObject.Instance;
            IModel model = arena.ActiveModel;
            model.NumberOfReplications = "2";
            model.ReplicationLength = "20";
            // The using block disposes the engine even when an assertion inside it fails.
            using (ArenaEngine engine = new ArenaEngine(arena, model, true))
            {
                var statuses = new List<StatusType>();
                var replications = new List<RunReplication>();
                var clock = new List<KeyValuePair<double, DateTime>>();
                int cleared = 0, added = 0;
                // All handlers are attached before Start, so events from the start of replication
                // 1 are not missed.
                engine.State.Entities.ObjectChanged += (s, e) => { if (e.ChangeType == ObjectChangeType.Added) added++; };
                engine.StatusChanged += (s, e) => statuses.Add(e.Status);
                engine.RunReplicationChanged += (s, r) => replications.Add(r);
                engine.State.SystemCleared += (s, e) => cleared++;
                engine.State.TimeEvent += (s, e) => clock.Add(new KeyValuePair<double, DateTime>(e.Time, DateTime.Now));
                PlaybackTests.ShowAll(engine);
                // 0.5 time units a frame of 0.05 s: a walk of 1 time unit takes 0.1 s.
                engine.Properties.TimeUnitsPerFrame = 0.5;

                engine.Start();
                // The test waits for both the Stopped mode and the RunEnd status, so the lists
                // compared below are complete.
                PlaybackTests.WaitFor(() => engine.RunMode == RunMode.Stopped && statuses.Contains(StatusType.RunEnd));

                // ClearSystem appears once, between the two replications.
                Assert.Equal("RunBegin RunBeginSimulation RunBeginReplication RunEndReplication ClearSystem RunBeginReplication RunEndReplication RunEndSimulation RunEnd", string.Join(" ", statuses));
                // RunReplicationChanged reports Initialized once, EndReplication once per
                // replication, and Completed at the end.
                Assert.Equal("Initialized EndReplication EndReplication Completed", string.Join(" ", replications));
                Assert.Equal(2, engine.State.Replication);
                // SystemCleared is expected twice, once for each replication.
                Assert.Equal(2, cleared);
                // The clock stops at the replication length of 20 set above.
                Assert.Equal(20.0, engine.State.TNOW);
                Assert.Equal(new DateTime(2026, 1, 5, 8, 0, 0), engine.State.DateTimeOffset);

                // The replayed state agrees with itself: the queue holds what its NQ status says, the Teller is busy while
                // it serves, and every entity still there is in the queue, served or on its way.
                RuntimeState st = engine.State;
                // The tables are indexed from 1, so these are the model's first queue and first
                // resource.
                Queue queue = st.Queues[1];
                Resource teller = st.Resources[1];
                // Status key (1,0) is expected to hold the queue length as a double.
                Assert.Equal((double)queue.Count, st.StatusExpressions[new StatusExprTableKey(1, 0)].Value);
                Assert.Equal(teller.Seize.Count > 0 ? "Busy" : "Idle", teller.State.Name);
                Assert.True(teller.Seize.Count <= 2);
                Assert.True(added > 5);
                // An entity that is in neither the queue nor the Teller's seize area must have a
                // path, that is, be walking.
                Assert.All(st.Entities.Values, e => Assert.True(queue.IndexOf(e) >= 0 || teller.Seize.IndexOf(e) >= 0 || e.Path != null));

                // Pacing: while a customer walks (1 time unit), the listener holds the events back for the walk's 0.1 s.
                int start = clock.FindIndex(c => c.Key > 0);
                // The end index is the first clock event a walk's length after the first nonzero
                // time. At 0.5 time units per 0.05 s frame, a walk of 1 time unit takes 2 frames.
                // The check below asks for at least 0.08 s of wall time between the two events.
                int end = clock.FindIndex(c => c.Key == clock[start].Key + ArenaApplication.BankModel.WalkTime);
                Assert.True(end > start);
                Assert.True((clock[end].Value - clock[start].Value).TotalSeconds >= 0.08);
            }
        }

        /// <summary>
        /// The replication is made too long to end on its own, and 100 time units per frame move
        /// the clock quickly. Only Stop can end this run.
        /// </summary>
        [Fact]
        public void PausesResumesAndStopsALiveRun()
        {
            ArenaObject arena = ArenaObject.Instance;
            IModel model = arena.ActiveModel;
            model.NumberOfReplications = "1";
            model.ReplicationLength = "100000";
            using (ArenaEngine engine = new ArenaEngine(arena, model, true))
            {
                var statuses = new List<StatusType>();
                engine.StatusChanged += (s, e) => statuses.Add(e.Status);
                PlaybackTests.ShowAll(engine);
                engine.Properties.TimeUnitsPerFrame = 100;

                engine.Start();
                // The test waits until the clock has passed 5, so Pause hits a running engine.
                PlaybackTests.WaitFor(() => engine.State.TNOW > 5);
                engine.Pause();
                PlaybackTests.WaitFor(() => engine.RunMode == RunMode.Paused);
                double paused = engine.State.TNOW;
                // If the clock is unchanged after 300 ms, the paused engine is holding time still.
                Thread.Sleep(300);
                Assert.Equal(paused, engine.State.TNOW);

                // Start on a paused engine resumes it, which adds the Resume status.
                engine.Start();
                PlaybackTests.WaitFor(() => engine.RunMode == RunMode.Running && engine.State.TNOW > paused);
                engine.Stop();
                PlaybackTests.WaitFor(() => engine.RunMode == RunMode.Stopped && statuses.Contains(StatusType.RunEnd));
                // A clock below the replication length shows that Stop ended the run early.
                Assert.True(engine.State.TNOW < 100000);
                // Exactly one Pause and one Resume are expected, in that order.
                Assert.Equal("Pause Resume", string.Join(" ", statuses.Where(x => x == StatusType.Pause || x == StatusType.Resume)));
                Assert.Equal(StatusType.RunEnd, statuses.Last());
            }
        }
    }
}
