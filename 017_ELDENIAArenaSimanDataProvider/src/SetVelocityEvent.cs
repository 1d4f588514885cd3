using System;
using System.Collections.Generic;
using ELDENIA.Arena.Timer;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Representa um evento do tipo SetVelocity
    /// </summary>
    public class SetVelocityEvent : SmEvent
    {
        public const int Type = 17;

        private int _Conveyor;
        private double _Velocity;

        private Dictionary<Entity, double> _oldVelocities;

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="SetVelocityEvent"/>
        /// a partir do arquivo informado
        /// </summary>
        /// <param name="file">Arquivo de onde será lido o evento</param>
        /// <param name="docVersion">Versão do arquivo PBK</param>
        public SetVelocityEvent(PbkFile file, int docVersion) 
            : base(file, docVersion)
        {
        }

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="SetVelocityEvent"/>
        /// </summary>
        public SetVelocityEvent(int cnv, double velocity)
        {
            _Conveyor = cnv;
            _Velocity = velocity;
        }

        /// <summary>
        /// ID da conveyor associada ao evento
        /// </summary>
        public int Conveyor
        {
            get { return _Conveyor; }
        }

        /// <summary>
        /// Velocidade associada ao evento
        /// </summary>
        public double Velocity
        {
            get { return _Velocity; }
        }

        /// <summary>
        /// Nome do evento
        /// </summary>
        public override string Name
        {
            get { return "SetConveyorVelocty"; }
        }

        /// <summary>
        /// Carrega os valores a partir do documento informado
        /// </summary>
        /// <param name="file">Arquivo que serão carregados os dados</param>
        /// <param name="docVersion">Versão do arquivo PBK</param>
        protected override void Parse(PbkFile file, int docVersion)
        {
            _Conveyor = file.ReadInt();
            _Velocity = file.ReadDouble();
        }

        protected override bool Do(IRuntime rt)
        {
            Conveyor conv = rt.State.Conveyors[Conveyor];

            _oldVelocities = null;

            if (!conv.Filtered)
            {
                // A fresh dictionary on each Do keeps repeated Do/Undo cycles from mixing saved
                // velocities.
                _oldVelocities = new Dictionary<Entity, double>();

                foreach (KeyValuePair<int, SegmentLink> item in conv.Segment.Links)
                {
                    foreach (Entity ent in item.Value)
                    {
                        // Dictionary.Add throws on a duplicate key, so an entity must appear on
                        // only one link of the conveyor.
                        _oldVelocities.Add(ent, ent.Velocity);
                        // Every entity on every link of the conveyor gets the same velocity.
                        ent.Velocity = Velocity;
                    }
                }
            }

            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Null when Do skipped a filtered conveyor, so there are no velocities to restore.
            if (_oldVelocities == null)
            {
                return true;
            }

            foreach (KeyValuePair<Entity, double> item in _oldVelocities)
            {
                item.Key.Velocity = item.Value;
            }

            return true;
        }
    }
}
