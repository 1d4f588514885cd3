/*
 * Adds an edit-by-copy cycle to data objects. An original creates a clone tree of itself and its
 * owned objects, edits are made on the clone, and then the original either takes the changes back
 * (update or commit) or drops them (discard). Original and clone point at each other through
 * private links and share a clone root ID that names the session. Their IDs differ only by the
 * "_C" suffix. CreateClone must be called on the root first; UpdateClone, CommitClone and
 * DiscardClone must then be called on that same root, since they reject any object whose clone's
 * root ID is not its own ID.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using ELDENIA.DataStore;

namespace ELDENIA.DataStore.Engine
{
    [ComVisible(false)]
    public abstract class CloneableObject : DataObject, ICloneable
    {
        // constructors

        protected CloneableObject() { SetIsClone(false); }

        // properties

        /// <summary>
        /// Gets value indicating if object is clone.
        /// </summary>
        [DataProperty(1)]
        [NoCloneProperty]
        public bool IsClone { get { return (bool)Properties[1]; } }
        /// <summary>
        /// Slot 1 of Properties holds the clone flag; the constructor sets it to false, so the cast
        /// in IsClone does not meet an unset slot on a constructed object.
        /// </summary>
        protected void SetIsClone(bool isClone) { Properties[1] = isClone; }

        /// <summary>
        /// Gets valu indicating if object has clone.
        /// </summary>
        public bool HasClone { get { return (m_Clone != null) && !m_Clone.IsDisposed; } }

        /// <summary>
        /// Gets root ID identifying cloning session.
        /// </summary>
        [NoCloneProperty]
        [DataProperty(2)]
        public string CloneRootID { get { return Properties[2] as string; } }
        /// <summary>
        /// Slot 2 holds the session root ID; the original and every object in its clone tree carry
        /// the same value, and ResetProperties sets it back to the empty string.
        /// </summary>
        protected void SetCloneRootID(string id) { Properties[2] = id; }

        /// <summary>
        /// Gets original object.
        /// </summary>
        [XmlIgnore]
        public CloneableObject Original { get { return m_Original; } }
        ICloneable ICloneable.Original { get { return Original; } }
        /// <summary>
        /// Link from a clone to the object it was copied from; it is null for objects created
        /// inside a clone tree until Update builds an original for them.
        /// </summary>
        private CloneableObject m_Original;
        protected void SetOriginal(CloneableObject obj) { m_Original = obj; }

        /// <summary>
        /// Gets clone or null if it is not yet created.
        /// </summary>
        [XmlIgnore]
        public CloneableObject Clone { get { return m_Clone; } }
        ICloneable ICloneable.Clone { get { return Clone; } }
        /// <summary>
        /// Link from an original to its clone; set by CreateClone, or by Update when it builds a
        /// new original, and cleared by ResetProperties.
        /// </summary>
        private CloneableObject m_Clone;
        protected void SetClone(CloneableObject obj) { m_Clone = obj; }

        // methods

        // helper methods

        private string BindIDSuffix(string value) { if (!value.EndsWith(_CloneIDSuffix)) value += _CloneIDSuffix; return value; }
        /// <summary>
        /// Bind appends "_C" only if it is missing, and UnBind strips one trailing "_C"; for
        /// example, "Item7" binds to "Item7_C" and "Item7_C" unbinds to "Item7".
        /// </summary>
        private string UnBindIDSuffix(string value) { if (value.EndsWith(_CloneIDSuffix)) value = value.Substring(0, value.Length - _CloneIDSuffix.Length); return value; }

        /// <summary>
        /// Normalizes an ID for this object's side of the pair: clone IDs always end with the
        /// suffix and original IDs never do; null passes through unchanged.
        /// </summary>
        protected string GetCloneableObjectID(string id)
        {
            if (id != null) return IsClone ? BindIDSuffix(id) : UnBindIDSuffix(id);
            return null;
        }
        /// <summary>
        /// Every ID assignment goes through the normalization, so a clone cannot hold an unsuffixed
        /// ID.
        /// </summary>
        protected override void SetID(string value) { base.SetID(GetCloneableObjectID(value)); }

        public static readonly string _CloneIDSuffix = "_C";

        // reference properties

        protected object GetReferenceProperty(string referenceID)
        {
            // Reference properties store the target's ID string and resolve it on each read
            // through the root serializer's lookup; an empty ID returns null without a lookup.
            if (Convertible.IsEmpty(referenceID)) return null;
            return ObjectRoot.RootSerializer.GOL[(object)referenceID];
        }
        protected object GetReferenceProperty(string referenceClassID, string referenceID)
        {
            if (Convertible.IsEmpty(referenceID)) return null;
            return ObjectRoot.RootSerializer.GOL[referenceClassID, (object)referenceID];
        }
        protected void SetReferenceProperty(int index, CloneableObject value)
        {
            // A null target is stored as the empty string, which the getters turn back into null.
            // An original target is always accepted, a clone target only if it comes from this
            // object's own session, and any other clone throws.
            if (value == null) { SetProperty(index, Convertible.EmptyString); return; }
            if (!value.IsClone || (value.IsClone && (value.CloneRootID == CloneRootID))) { SetProperty(index, value.ID); return; }
            throw new Exception("Cannot set reference to object from different cloning scope.");
        }

        protected object GetExternalReferenceProperty(ExternalReference reference)
        {
            if (Convertible.IsEmpty(reference.Object)) return null;
            return RootSerializer.ExternalReferences[reference.Document].Reference.RootSerializer.EOL[reference.Object];
        }
        protected void SetExternalReferenceProperty(int index, CloneableObject value)
        {
            // Before the reference is stored, the target's root is registered with this
            // serializer's external references; clone targets are rejected with an exception.
            if (value == null) { SetProperty(index, ExternalReference.Empty); return; }
            if (!value.IsClone)
            {
                RootSerializer.ExternalReferences.Add(value.ObjectRoot);
                SetProperty(index, new ExternalReference((SerializableObject)value));
                return;
            }
            throw new Exception("Cannot set external reference to cloned object.");
        }

        /// <summary>
        /// Both setters pass !IsClone as the last argument and differ only in the third, which is
        /// false in SetPropertyNoCheck, the setter Update uses to write into originals.
        /// </summary>
        protected override void SetProperty(int index, object value) { SetProperty(index, value, true, !IsClone); }
        protected void SetPropertyNoCheck(int index, object value) { SetProperty(index, value, false, !IsClone); }

        // reinitialization methods

        protected override void Initialize(InitStructure init)
        {
            // Only an InitStructureEx carries clone state, so an object initialized with a plain
            // InitStructure keeps IsClone false from the constructor.
            base.Initialize(init);
            if (init is InitStructureEx)
            {
                InitStructureEx iinit = (InitStructureEx)init;
                SetIsClone(iinit.IsClone);
                SetCloneRootID(iinit.CloneRootID);
                SetOriginal((CloneableObject)iinit.Original);
            }
        }

        protected override void ValidateDataProperty(DataProperty property)
        {
            // Clones skip class index properties entirely, including base validation.
            if ((property is ClassIndexProperty) && IsClone) return;
            // A missing object-valued property is created inside this object's session, with no
            // original and this object as parent, so new children of a clone are clones that
            // Update later gives originals.
            if ((Properties[property.Index] == null) && (property.Type == DataPropertyType.Object)) ValidateObjectProperty(property, new InitStructureEx(IsClone, CloneRootID, null, ObjectRoot, this));
            base.ValidateDataProperty(property);
        }

        protected override void Validate()
        {
            // The ID is re-derived from the counterpart so the pair stays in step: a clone of
            // "Order3" registers as "Order3_C", and an original whose clone is "Order3_C"
            // registers as "Order3". Objects without a counterpart keep their ID.
            if (IsClone && (Original != null))
            {
                ReRegisterID(GetCloneableObjectID(Original.ID));
            }
            else if (Clone != null)
            {
                ReRegisterID(GetCloneableObjectID(Clone.ID));
            }
            base.Validate();
        }

        // cloning support

        protected override InitStructure CreateOwnedObjectInitStructure() { return new InitStructureEx(IsClone, CloneRootID, null, ObjectRoot, this); }

        protected virtual CloneableObject CreateClone(string rootID, Serializable parent)
        {
            // Refused on clones, on objects that already have a clone, and on objects tagged with
            // a different non-empty root ID; owned objects arrive here through ICloneable.Create
            // carrying the root's session ID.
            if (IsClone || (Clone != null) || (!Convertible.IsEmpty(CloneRootID) && (CloneRootID != rootID))) throw new Exception("Cannot create clone on a clone, already cloned object or object from different cloning session.");
            // The runtime type needs a parameterless constructor; if the instance is not a
            // CloneableObject, nothing is linked and null is returned.
            CloneableObject result = Activator.CreateInstance(GetType()) as CloneableObject;
            if (result != null)
            {
                // The original records its clone and the session root, while the clone receives
                // the clone flag, the session and its original through the init structure.
                SetClone(result);
                SetCloneRootID(rootID);
                result.Initialize(new InitStructureEx(true, rootID, this, ObjectRoot, parent));
                // copy properties
                for (int i = 0; i < Properties.Length; i++)
                {
                    DataProperty property = TypeProperties[i];
                    // Indexer and non-cloneable properties are not copied.
                    if (!(property is IndexerProperty) && !(property is NonCloneableProperty))
                        switch (property.Type)
                        {
                            case DataPropertyType.Primitive:
                                result.Properties[i] = Properties[i];
                                break;
                            case DataPropertyType.Object:
                                // Owned objects are cloned recursively into the same session with
                                // the new clone as parent; a null or non-cloneable value is not
                                // copied.
                                ICloneable cln = Properties[i] as ICloneable;
                                if (cln != null) result.Properties[i] = cln.Create(rootID, result);
                                break;
                            case DataPropertyType.Array:
                                // Arrays get a shallow copy, so their element objects are shared
                                // with the original.
                                if (Properties[i] != null) result.Properties[i] = ((Array)Properties[i]).Clone();
                                break;
                            case DataPropertyType.Enum:
                                result.Properties[i] = Properties[i];
                                break;
                            case DataPropertyType.Header:
                                result.Properties[i] = Properties[i];
                                break;
                        }
                }

                // Validation gives the clone its suffixed ID derived from the original's ID.
                result.Validate();
            }
            return result;
        }

        ICloneable ICloneable.Create(string cloneRootID, Serializable parent) { return CreateClone(cloneRootID, parent); }
        /// <summary>
        /// Starts a session whose root ID is this object's own ID, which is what the Update, Commit
        /// and Discard wrappers below check for.
        /// </summary>
        public CloneableObject CreateClone() { return CreateClone(ID, ObjectParent); }

        void ICloneable.Commit() { Commit(); }
        /// <summary>
        /// Copies the changes back, then disposes the clone tree and clears the originals' links.
        /// </summary>
        protected void Commit() { Update(); Discard(); }
        public virtual void CommitClone()
        {
            if (IsClone || (Clone == null)) throw new Exception("Commited can be original only or clone doesn't exist.");
            // Only the object that started the session may finish it; an owned object inside the
            // tree has a clone whose root ID is the session root rather than its own ID, so the
            // call throws.
            if (Clone.CloneRootID == ID)
                Clone.Commit();
            else
                throw new Exception("Commited can be only clone's root object.");
        }

        void ICloneable.Update() { Update(); }
        protected virtual void Update()
        {
            // Runs on the clone side. A clone without an original gets a new one of the same type,
            // linked both ways and tagged with the session, and parented under the original of the
            // clone's parent, so that parent must already have an original.
            if (!IsClone) throw new Exception("Applicable only on clones.");
            if (Original == null)
            {
                SetOriginal(Activator.CreateInstance(GetType()) as CloneableObject);
                if (Original != null)
                {
                    Original.SetClone(this);
                    Original.SetCloneRootID(CloneRootID);
                    Original.Initialize(new InitStructure(ObjectRoot, (((ICloneable)ObjectParent).Original as Serializable)));
                }
            }
            for (int i = 0; i < Properties.Length; i++)
            {
                DataProperty property = TypeProperties[i];
                if (!(property is IndexerProperty) && !(property is NonCloneableProperty))
                    switch (property.Type)
                    {
                        case DataPropertyType.Primitive:
                            // clone path value
                            object value = Properties[i]; if ((property is ReferenceProperty) && !Convertible.IsEmpty(value)) value = UnBindIDSuffix((string)value);
                            Original.SetPropertyNoCheck(i, value);
                            break;
                        case DataPropertyType.Object:
                            // update object
                            object oChange = null; ICloneable oCloneable = (Properties[i] as ICloneable);
                            if (oCloneable != null)
                            {
                                // The child is updated first, so its Original exists and becomes
                                // the value stored on this object's original; a non-cloneable
                                // child yields null.
                                oCloneable.Update();
                                oChange = oCloneable.Original;
                            }
                            object previous = Original.Properties[i];
                            // Lists are exempt from the removal, and nothing is removed when the
                            // original already holds the child's original.
                            if (previous != null && !(previous is IListInt) && !previous.Equals(oChange))
                                // Remove whatever contains this object because 
                                // the object will become owned by some other
                                // place after we set it to the original 
                                this.RemoveSingleOwnerMember((DataObject) previous);

                            Original.SetPropertyNoCheck(i, oChange);
                            break;
                        case DataPropertyType.Enum:
                            Original.SetPropertyNoCheck(i, Properties[i]);
                            break;
                        case DataPropertyType.Array:
                            // The clone's array instance is handed to the original as it is,
                            // without a copy.
                            Original.SetPropertyNoCheck(i, Properties[i]);
                            break;
                        case DataPropertyType.Header:
                            Original.SetPropertyNoCheck(i, Properties[i]);
                            break;
                    }
            }

            // Validating the original re-derives its unsuffixed ID from the clone's ID.
            Original.Validate();
        }
        public void UpdateClone()
        {
            if (IsClone || (Clone == null)) throw new Exception("Updated can be original only or clone doesn't exist.");
            if (Clone.CloneRootID == ID)
                Clone.Update();
            else
                throw new Exception("Updated can be only clone's root object.");
        }

        void ICloneable.Discard() { Discard(); }
        protected virtual void Discard()
        {
            for (int i = 0; i < Properties.Length; i++)
            {
                DataPropertyType type = TypeProperties[i].Type;
                if (type == DataPropertyType.Object)
                {
                    object oChange = null; ICloneable oCloneable = (Properties[i] as ICloneable);
                    if (oCloneable != null)
                    {
                        oCloneable.Discard();
                        oChange = oCloneable.Original;
                    }
                    object oPrevious = ((Original == null) ? null : Original.Properties[i]);
                    // If the original holds a different child than the one the clone's child maps
                    // to, for example one replaced before a discard without update, that old
                    // child's clone links are cleared throughout its subtree.
                    if ((oPrevious != null) && !oPrevious.Equals(oChange)) ((ICloneable)oPrevious).ResetObjectHierarchy();
                }
            }
            // The original is unlinked before the clone disposes itself; after Commit the original
            // keeps the values copied into it.
            if (Original != null) Original.ResetProperties();
            Dispose();
        }
        public void DiscardClone()
        {
            if (IsClone || (Clone == null)) throw new Exception("Discarded can be original only or clone doesn't exist.");
            if (Clone.CloneRootID == ID)
                Clone.Discard();
            else
                throw new Exception("Discarded can be only clone's root object.");
        }

        void ICloneable.ResetProperties() { ResetProperties(); }
        protected virtual void ResetProperties()
        {
            SetClone(null);
            // Clearing the root ID lets this object start a new session, since CreateClone rejects
            // a different non-empty root ID.
            SetCloneRootID(Convertible.EmptyString);
        }

        void ICloneable.ResetObjectHierarchy() { ResetObjectHierarchy(); }
        protected virtual void ResetObjectHierarchy()
        {
            // Clears links depth-first through owned objects, then on this object.
            for (int i = 0; i < Properties.Length; i++)
            {
                DataPropertyType type = TypeProperties[i].Type;
                if (type == DataPropertyType.Object)
                {
                    ICloneable oCloneable = (Properties[i] as ICloneable);
                    if (oCloneable != null) oCloneable.ResetObjectHierarchy();
                }
            }
            ResetProperties();
        }
    }
}
