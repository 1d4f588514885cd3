/*
 * Updates a status expression's value and time from a recorded status change, keyed by object id
 * and index. Undo puts back the value and time it saved. Parse reads the value in one of two
 * layouts, depending on the document version.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class StatusEvent : SmEvent
    {
        #region Constants

        public const int Type = 2;

        #endregion

        #region Members
        int _ObjId;
        /// <summary>
        /// The value is typed as object because Parse may store either a double or a string in it.
        /// </summary>
        object _Value;
        int _Index;
        double _TNow;
        object _oldValue;
        double _oldTNow;
        #endregion

        #region Constructors

        public StatusEvent(PbkFile file, int docVersion) : base(file, docVersion) { }

        public StatusEvent(int objId, object value, int index, double tnow)
        {
            _ObjId = objId;
            _Value = value;
            _Index = index;
            _TNow = tnow;
        }
        #endregion

        #region Properties

        public int ObjId
        {
            get { return _ObjId; }
        }

        public object Value
        {
            get { return _Value; }
        }

        public int Index
        {
            get { return _Index; }
        }

        public double TNow
        {
            get { return _TNow; }
        }
        #endregion

        #region Serialization

        protected override void Parse(PbkFile file, int docVersion)
        {
            _ObjId = file.ReadInt();
            _Value = null;
            // From this version on, a type code comes before the value: 0 means a double and 1
            // means a string. Any other code leaves _Value null and reads no value, so the next
            // int read is Index. Older documents always store a double.
            if (docVersion >= PBFReader.PBF_VERSION_ADDEDENTITYTYPE)
            {
                int valueType = file.ReadInt();
                switch (valueType)
                {
                    case 0:
                        _Value = file.ReadDouble();
                        break;
                    case 1:
                        _Value = file.ReadString();
                        break;
                }
            }
            else { _Value = file.ReadDouble(); }
            // Index and TNow follow the value in both layouts.
            _Index = file.ReadInt();
            _TNow = file.ReadDouble();
        }
        #endregion

        #region Methods

        public override string ToString()
        {
            // The Index field is shown under the label Id.
            return string.Format("ObjId={0}, Id={1}, TNow={2}, Value={3}", _ObjId, _Index, _TNow, _Value);
        }

        protected override bool Do(IRuntime rt)
        {
            // The lookup key combines ObjId and Index. If no expression matches, Do returns false
            // and saves nothing.
            StatusExprTableKey sxKey = new StatusExprTableKey(ObjId, Index);
            if (rt.State.StatusExpressions.ContainsKey(sxKey))
            {
                // there is a StatusExpression object associated with this status change
                StatusExpression statusExp = rt.State.StatusExpressions[sxKey];
                // The old time and value are saved before each is overwritten, so Undo can restore
                // both.
                _oldTNow = statusExp.TNow;
                statusExp.TNow = TNow;
                _oldValue = statusExp.Value;
                statusExp.Value = Value;
                return true;
            }
            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Undo rebuilds the same key and indexes the table without a check, so it relies on Do
            // having found the expression.
            StatusExprTableKey sxKey = new StatusExprTableKey(ObjId, Index);
            StatusExpression statusExp = rt.State.StatusExpressions[sxKey];
            statusExp.TNow = _oldTNow;
            statusExp.Value = _oldValue;
            return true;
        }
        #endregion
    }
}
