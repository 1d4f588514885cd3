/*
 * Collects engine commands into one batch and sends them to the engine control in a single call,
 * through one shared instance. InitBatch must supply the control before any commit, and it clears
 * whatever was queued. Run sends the batch at once unless a transaction opened by BeginTransaction
 * is in progress, in which case commands accumulate until EndTransaction sends them. Results of
 * the last send are read through Result or SingleResult.
 */
using System;
using System.Collections.Generic;
using VisCore.XMLSerializer;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    public class Batch : MarshalByRefObject
    {
        /// <summary>
        /// Pending commands, replaced with an empty batch after every commit, whether the send
        /// succeeded or threw.
        /// </summary>
        private CCommandBatch m_batch;
        private List<CCommandResult> m_result;
        /// <summary>
        /// Counts commands queued since the last reset; a value of zero makes a commit skip the
        /// engine call.
        /// </summary>
        private int m_counter;
        private bool m_transaction;
        private double m_tNow;

        static Batch()
        {
            m_instance = new Batch();
        }

        public static Batch Instance
        {
            get
            {
                return m_instance;
            }
        }

        public static void InitBatch(EngineLibrary.EngineLibraryControl engineLibraryControl)
        {
            m_control = engineLibraryControl;
            m_instance.Reset();
        }

        public override object InitializeLifetimeService()
        {
            // Returning null gives the remoting lease no expiry, so the shared instance stays
            // reachable across app domains.
            return null;
        }

        protected Batch()
        {
            Reset();
        }

        protected void Reset()
        {
            m_batch = new CCommandBatch();
            m_counter = 0;
        }

        public EngineLibraryControl EngineControl
        {
            get
            {
                return m_control;
            }
        }

        public List<CCommandResult> Result
        {
            get
            {
                // Hidden while a transaction is open, because the stored list belongs to the
                // previous send.
                if (m_transaction)
                    return null;

                return m_result;
            }
        }

        /// <summary>
        /// The value of the one query command of the last batch: two vectors as a Vector array, a
        /// bitmap, or an int; null when the batch returned none.
        /// </summary>
        public object SingleResult
        {
            get
            {
                List<CCommandResult> results = Result;
                if (results == null)
                    return null;
                // The first result of one of the four types wins; later ones are ignored, and
                // results of other types are skipped.
                foreach (CCommandResult result in results)
                {
                    if (result is CCommandResultTwoVectors)
                        return new ELDENIA.Arena3D.Design.Vector[] { ((CCommandResultTwoVectors)result).Vect1, ((CCommandResultTwoVectors)result).Vect2 };
                    if (result is CCommandResultVector)
                        return ((CCommandResultVector)result).Vect;
                    if (result is CCommandResultBitmapData)
                        return ((CCommandResultBitmapData)result).Bitmap;
                    if (result is CCommandResultInt)
                        return ((CCommandResultInt)result).Value;
                }
                return null;
            }
        }

        public void AddCommand(CCommand command)
        {
            m_batch.AddCommandToList(command);

            ++m_counter;
        }

        public void AddCommand(BaseSceneNode sceneNode, CCommand command)
        {
            AddCommand(command);
        }

        public void Run()
        {
            // Inside a transaction the commands stay queued for EndTransaction.
            if (m_transaction)
                return;

            Commit();
        }

        protected void Commit()
        {
            if (m_control == null)
                throw new Exception("Batch class is not properly initialized.");

            // Cleared first so that an empty or failed send leaves no stale results; with no
            // commands queued, Result stays null.
            m_result = null;
            if (m_counter == 0)
                return;

            try
            {
                m_result = m_control.RunCommandBatch(m_batch);
            }
            finally
            {
                // Runs even when the engine call throws, so a failing batch is dropped rather than
                // resent.
                Reset();
            }
        }
        
        public void BeginTransaction(double tNow = 0)
        {
            // Records the time exposed by TNOW; transactions are not counted, so a second Begin
            // needs only one End.
            m_tNow = tNow;
            m_transaction = true;
        }

        public void EndTransaction()
        {
            try
            {
                Commit();
            }
            finally
            {
                // Cleared even if the commit throws, so later Run calls send immediately again.
                m_transaction = false;
            }
        }

        public double TNOW
        {
            get
            {
                return m_tNow;
            }
        }

        private static Batch m_instance;
        private static EngineLibraryControl m_control;
    }
}
