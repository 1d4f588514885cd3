/*
 * Turns the process command line into Command objects and runs them in priority order. A single
 * instance is created at type load. It fills a sorted table from lowercased command names to
 * NamespaceClassName, first with built-in names and then with every "command" node of the registry
 * file. It then walks the arguments, resolving each "/name" through that table and building the
 * type via ReflectionHelper with the following non-switch tokens as a string[]. Callers then run
 * the parsed actions in two passes, split by ServicesRequired, and read individual options through
 * the static accessors.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;

using ELDENIA.ADK.UI.Logging;

namespace ELDENIA.ADK.UI.Commands {
    public class ApplicationCommands : MarshalByRefObject {
        /// <summary>
        /// Lowercased command name (no '/') to NamespaceClassName. SortedList.Add throws
        /// ArgumentException on a duplicate key, so a registry id equal to a built-in name such as
        /// "debug" fails the static initialization.
        /// </summary>
        protected SortedList m_list;
        /// <summary>
        /// Commands in the order they were parsed from the command line, possibly followed by an
        /// added NoSplashOption.
        /// </summary>
        protected CommandCollection m_commands;

        // Singleton instance of this class
        static ApplicationCommands m_instance = new ApplicationCommands();

        // Static constructor to create the singleton instance.
        static ApplicationCommands() {
        // The field initializer runs before this body, so m_instance already exists; any exception
        // here surfaces as a TypeInitializationException on first use of the class.
        m_instance.InitializeSingleton(); }
        public override object InitializeLifetimeService() {
          return null; // Lease will live forever while the app is running.
        }

        // Static property to retreive the singleton instance.
        public static ApplicationCommands Instance { get { return m_instance; } }

        // protected constructor is used to prevent other classes from calling new()
        protected ApplicationCommands() {
            m_list = new SortedList();
            m_commands = new CommandCollection(); 
        }

        // Initializer method
        protected void InitializeSingleton() {
            // Built-in names are added before registry entries, so a clash is reported on the
            // registry entry, and the executable-path key exists before parsing starts.
            LoadDefaultCommandTypes();
            LoadCommandTypes();
            m_commands.AddRange(LoadCommandsFromCmdLine());

            // When the collection reports any actions and no NoSplashOption was parsed, one is
            // added with null arguments, so NoSplash then returns it instead of Command.Empty.
            if (m_commands.GetCommandActions(true).Length > 0 && m_commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.NoSplashOption)) == Command.Empty)
            { m_commands.Add(new ELDENIA.ADK.UI.Commands.NoSplashOption(null)); }
        }

        /// <summary>
        /// Each accessor looks up the singleton's collection by exact type; Command.Empty is what
        /// the collection yields when no such command was parsed.
        /// </summary>
        public static Command ApplicationOption { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.ApplicationOption)); } }
        public static Command NoSplash { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.NoSplashOption)); } }
        public static Command Debug { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.DebugOption)); } }        
        public static Command Test { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.TestOption)); } }        
        public static Command Silent { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.SilentOption)); } }        
        public static Command Register { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.RegisterCommand)); } }
        public static Command Unregister { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.UnregisterCommand)); } }
        public static Command RegistryFile { get { return ApplicationCommands.Instance.Commands.GetCommandByType(typeof(ELDENIA.ADK.UI.Commands.RegFileOption)); } }
        public CommandCollection Commands { get { return m_commands; } }

        /// <summary>
        /// Runs only CommandAction items whose ServicesRequired is false. The outer loop counts
        /// down from First to Last, so nothing runs unless First's value is at least Last's. Within
        /// one priority the list is walked backwards: for [A, B] with equal priority, B runs before
        /// A. Items whose priority lies outside that range are never run.
        /// </summary>
        public void ExecuteNonServiceCommands() {
            for (int p = (int)CommandPriority.First; p >= (int)CommandPriority.Last; p--)
                for (int i = m_commands.Count - 1; i >= 0; --i) {
                  CommandAction cmd = m_commands[i] as CommandAction;
                    if (cmd != null && cmd.ServicesRequired == false && (int)cmd.Priority == p) { cmd.Execute(); }
                }
        }
        /// <summary>
        /// Same walk as ExecuteNonServiceCommands, but only for actions with ServicesRequired true;
        /// together the two methods cover every action with an in-range priority once, and the
        /// caller decides when each pass runs.
        /// </summary>
        public void ExecuteServiceCommands() {
            for (int p = (int)CommandPriority.First; p >= (int)CommandPriority.Last; p--)
                for (int i = m_commands.Count - 1; i >= 0; --i) {
                  CommandAction cmd = m_commands[i] as CommandAction;
                    if (cmd != null && cmd.ServicesRequired == true && (int)cmd.Priority == p) { cmd.Execute(); }
                }
        }

        /// <summary>
        /// Lazily yields one new instance of each registered type, in sorted key order, each built
        /// with a single null constructor argument; the executable-path key makes ApplicationOption
        /// part of the result. Failures to find an assembly or class throw from ReflectionHelper
        /// while enumerating, rather than being skipped.
        /// </summary>
        public IEnumerable<ELDENIA.ADK.UI.Commands.Command> GetAllPossibleCommands() 
        {
            foreach (DictionaryEntry de in m_list)
            {
              if(de.Value is NamespaceClassName nc)
              {
                Type cmdType = ReflectionHelper.GetTypeFromAssembly(nc.Assembly, nc.ClassName);
                if (cmdType != null)
                {
                  if(ReflectionHelper.CreateInstance(cmdType, new object[] { null }) is ELDENIA.ADK.UI.Commands.Command cmd)
                  { yield return cmd; }
                }
              }
            }
        }
        /// <summary>
        /// Searches the raw command line, where args[0] is not replaced, for "/" + cmdName ignoring
        /// case. It returns the first hit that resolves, with its following non-switch tokens as
        /// arguments. For "app.exe /Debug x /silent" and "debug" this yields a DebugOption built
        /// with ["x"]; with no hit it returns Command.Empty.
        /// </summary>
        public Command FindCommandOnCmdLine(string cmdName)
        {
            string[] cmdLineargs = Environment.GetCommandLineArgs();

            for (int i = 0; i < cmdLineargs.Length; i++)
            {
                if (cmdLineargs[i].ToLower() == "/" + cmdName.ToLower())
                {
                    Command cmd = GetCommandFromCmdLineArgs(cmdLineargs, i);
                    if (cmd != null)
                        return cmd;
                }
            }

            return ELDENIA.ADK.UI.Commands.Command.Empty;
        }


        /// <summary>
        /// All keys are lowercase and have no leading '/', matching how names are normalised before
        /// lookup.
        /// </summary>
        protected void LoadDefaultCommandTypes() {
            // Key is the lowercased executable path, without '/' as a name read from the command
            // line has none, because args[0] is replaced by that path, so the first argument
            // always resolves to ApplicationOption.
            m_list.Add(Application.ExecutablePath.ToLower().Replace("/", ""), new NamespaceClassName(typeof(ApplicationOption)));
            m_list.Add("regfile", new NamespaceClassName(typeof(RegFileOption)));
            m_list.Add("register", new NamespaceClassName(typeof(RegisterCommand)));
            m_list.Add("unregister", new NamespaceClassName(typeof(UnregisterCommand)));
            m_list.Add("nosplash", new NamespaceClassName(typeof(NoSplashOption)));
            m_list.Add("debug", new NamespaceClassName(typeof(DebugOption)));
            m_list.Add("test", new NamespaceClassName(typeof(TestOption)));
            m_list.Add("silent", new NamespaceClassName(typeof(SilentOption)));
            m_list.Add("decrypt", new NamespaceClassName(typeof(DecryptCommand)));
            // "?" maps to InfoCommand, the same type LoadCommandsFromCmdLine appends when it meets
            // an unknown name.
            m_list.Add("?", new NamespaceClassName(typeof(InfoCommand)));
        }

        protected void LoadCommandTypes() {
            // Each node's id, assembly and class attributes become a table entry; the type is only
            // loaded later, when the name is looked up.
            foreach (CRegistryNode oCommandNode in XPathRegistry.SelectNodesFromRegistryFile("//command")) {
                string cmdName = oCommandNode.Attributes["id"];
                string cmdAssembly = oCommandNode.Attributes["assembly"];
                string cmdClass = oCommandNode.Attributes["class"];

                // The id is lowercased because lookups lowercase the name.
                m_list.Add(cmdName.ToLower(), new NamespaceClassName(cmdAssembly, cmdClass));
            }
        }

        /// <summary>
        /// The lookup lowercases the name; a missing key makes the SortedList indexer return null,
        /// so null is returned, while a known name whose assembly or class cannot be found throws
        /// from ReflectionHelper.
        /// </summary>
        protected Type GetCommandTypeByName(string cmdName) {
          if(m_list[cmdName.ToLower()] is NamespaceClassName NS)
          { return ReflectionHelper.GetTypeFromAssembly(NS.Assembly, NS.ClassName); }
          return null;
        }
        /// <summary>
        /// Builds the command named at args[fromIndex]; every '/' in that token is removed, not
        /// only the leading one. The following tokens up to the next one starting with '/' become
        /// its arguments. For ["/regfile","a.xml","b","/debug"] and fromIndex 0 this gives name
        /// "regfile" and arguments ["a.xml","b"]. Returns null when the name is not in the table.
        /// </summary>
        protected Command GetCommandFromCmdLineArgs(string[] args, int fromIndex) {
          ArrayList args1 = new ArrayList();

            // the command arg e.g. /debug
            string cmd = args[fromIndex].Replace("/", "");

            // so begin with args[fromIndex] + 1 since [fromIndex] = /command
            int NextArgOffset = 1;
          
            string sArg = null;

            // Stops at the end of the array or at the next switch token.
            while (NextArgOffset + fromIndex < args.Length) {
                sArg = args[fromIndex + NextArgOffset];
                if (sArg.StartsWith("/"))
                    break;
                args1.Add(sArg);

                NextArgOffset += 1;
          }

            Type cmdType = GetCommandTypeByName(cmd);
            if (cmdType != null)
                return ReflectionHelper.CreateInstance(cmdType, new object[] { (string[])args1.ToArray(typeof(string)) }) as Command;

            return null;
        }

        /// <summary>
        /// Parses the whole command line left to right. args[0] is replaced by the executable path,
        /// so the first token always resolves through the default key to ApplicationOption, which
        /// takes any leading non-switch tokens. For "app.exe f1 /debug" this gives
        /// ApplicationOption(["f1"]) then DebugOption([]).
        /// </summary>
        protected Command[] LoadCommandsFromCmdLine() {
            bool UnrecognizedCommandFound = false;
            ArrayList cmds = new ArrayList();

            string[] args = Environment.GetCommandLineArgs();
            args[0] = Application.ExecutablePath; // Instead of the path given on the command line

            int i = 0;
            while (i < args.Length) {
            Command cmd = GetCommandFromCmdLineArgs(args, i);
            if (cmd != null) {
                    cmds.Add(cmd);
                    // Skips the command token plus its arguments; this relies on Arguments holding
                    // exactly the tokens passed to the constructor.
                    i += cmd.Arguments.Length + 1;
                }
                else {
                    // Parsing stops at the first unknown name, so any commands after it are
                    // dropped.
                    UnrecognizedCommandFound = true;
                    break;
                }
            }

            // An unknown name appends an InfoCommand after the commands parsed before it.
            if (UnrecognizedCommandFound == true)
                cmds.Add(new InfoCommand(null));
            return (Command[])cmds.ToArray(typeof(Command));
        }
    }
}
