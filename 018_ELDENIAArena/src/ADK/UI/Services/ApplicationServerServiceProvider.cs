using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// Runs deferred tasks: each task waits until its condition is true (tested whenever the
    /// application goes idle) and then runs once, e.g. opening the editor of a new document's scene
    /// once the document is open.
    /// </summary>
    [ServiceProvider(ServiceStartup.Auto)]
    public class ApplicationServerServiceProvider : IDisposable
    {
        private static ApplicationServerServiceProvider m_instance;
        private List<KeyValuePair<Func<bool>, Action>> m_tasks = new List<KeyValuePair<Func<bool>, Action>>();

        public ApplicationServerServiceProvider()
        {
            m_instance = this;
            System.Windows.Forms.Application.Idle += Application_Idle;
        }

        public static ApplicationServerServiceProvider Instance
        {
            get
            {
                if (m_instance == null)
                    new ApplicationServerServiceProvider();
                return m_instance;
            }
        }

        public void AddTask<T>(Func<bool> condition, Action<T> action, T argument)
        {
            m_tasks.Add(new KeyValuePair<Func<bool>, Action>(condition, delegate { action(argument); }));
        }

        /// <summary>
        /// Runs the tasks whose condition is true now; returns how many ran.
        /// </summary>
        public int RunReadyTasks()
        {
            int ran = 0;
            foreach (KeyValuePair<Func<bool>, Action> task in m_tasks.ToArray())
            {
                if (task.Key())
                {
                    m_tasks.Remove(task);
                    task.Value();
                    ran++;
                }
            }
            return ran;
        }

        private void Application_Idle(object sender, EventArgs e)
        {
            if (m_tasks.Count > 0)
                RunReadyTasks();
        }

        public void Dispose()
        {
            System.Windows.Forms.Application.Idle -= Application_Idle;
            if (m_instance == this)
                m_instance = null;
        }
    }
}
