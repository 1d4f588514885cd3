namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Representa um eventos de Inicialização de Transportador
    /// </summary>
    public class InitTrnEvent : SmEvent
    {
        /// <summary>
        /// Tipo do evento
        /// </summary>
        public const int Type = 24;

        private int _Transporter;
        private int _Unit;
        private int _Station;
        private int _State;

        private TransporterState _oldState;

        /// <summary>
        /// Inicializa novo objeto da classe <see cref="InitTrnEvent"/>
        /// utilizando o documento
        /// </summary>
        /// <param name="file">Arquivo de onde será lido o evento</param>
        /// <param name="docVersion">Versão do arquivo PBK</param>
        public InitTrnEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Inicializa novo objeto da classe <see cref="InitTrnEvent"/>
        /// </summary>
        /// <param name="trn">Transportador atrelado</param>
        /// <param name="unit">Unidade atrelada</param>
        /// <param name="station">Estação onde foi inicializado</param>
        /// <param name="state">Estado em que foi inicializado</param>
        public InitTrnEvent(int trn, int unit, int station, int state)
        {
            _Transporter = trn;
            _Unit = unit;
            _Station = station;
            _State = state;
        }

        /// <summary>
        /// ID da transporter relacionado ao evento
        /// </summary>
        public int Transporter
        {
            get { return _Transporter; }
        }

        /// <summary>
        /// ID da unitrelacionada ao evento
        /// </summary>
        public int Unit
        {
            get { return _Unit; }
        }

        /// <summary>
        /// Estação relacionada ao evento
        /// </summary>
        public int Station
        {
            get { return _Station; }
        }

        /// <summary>
        /// Estado relacionado ao evento
        /// </summary>
        public int State
        {
            get { return _State; }
        }

        /// <summary>
        /// Nome do evento
        /// </summary>
        public override string Name
        {
            get { return "InitTransporterEvent"; }
        }

        /// <summary>
        /// Carrega os valores a partir do documento informado
        /// </summary>
        /// <param name="file">Arquivo de onde serão carregados os dados</param>
        /// <param name="docVersion">Versão do arquivo PBK</param>
        protected override void Parse(PbkFile file, int docVersion)
        {
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _Station = file.ReadInt();
            _State = file.ReadInt();
        }

        /// <summary>
        /// Executa a mudança que o evento representa
        /// </summary>
        protected override bool Do(IRuntime rt)
        {
            // If the transporter ID is unknown, the event reports false and leaves the state
            // untouched.
            if (rt.State.Transporters.ContainsKey(Transporter))
            {
                Transporter trn = rt.State.Transporters[Transporter];

                // A filtered transporter is skipped but still counts as applied, so Do returns
                // true.
                if (!trn.Filtered)
                {
                    TransporterUnit unit = trn.Units[Unit];

                    // The previous unit state is kept for Undo. It is only captured when the
                    // transporter is not filtered.
                    _oldState = unit.State;
                    // The int read from the file is cast directly to TransporterState, with no
                    // range check.
                    unit.State = (TransporterState)State;

                    // If the station ID is not in the state, the unit state still changes but the
                    // unit is not parked.
                    if (rt.State.Stations.ContainsKey(Station))
                    {
                        Station s = rt.State.Stations[Station];
                        unit.AddContainer(s.Parking, -1);
                    }
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Desfaz as mudanças feitas pelo evento
        /// </summary>
        protected override bool Undo(IRuntime rt)
        {
            if (rt.State.Transporters.ContainsKey(Transporter))
            {
                Transporter trn = rt.State.Transporters[Transporter];
                if (trn.Filtered)
                    return true;
                TransporterUnit unit = trn.Units[Unit];

                if (rt.State.Stations.ContainsKey(Station))
                {
                    Station s = rt.State.Stations[Station];
                    // Undo takes the unit out of the station's parking before restoring its state,
                    // the reverse of Do's order.
                    unit.RemoveContainer(s.Parking);
                }

                unit.State = _oldState;

                return true;
            }

            return false;
        }
    }
}
