// Stand-in for the Torque X engine's core (GarageGames.Torque.Core): objects with components,
// the object database (names, templates, object types, registration, deferred deletion).
using System;
using System.Collections;
using System.Collections.Generic;
using GarageGames.Torque.Sim;

namespace GarageGames.Torque.Core
{
    public class TorqueObject
    {
        string _name;
        TorqueComponentCollection _components;

        public TorqueObject()
        {
            _components = new TorqueComponentCollection();
        }

        /// <summary>A named object is found by name in the database, registered or not (a template).</summary>
        public string Name
        {
            get { return _name; }
            set
            {
                _name = value;
                if (TorqueObjectDatabase.Instance != null)
                    TorqueObjectDatabase.Instance.SetName(this);
            }
        }

        /// <summary>Deletion is deferred to the end of the engine's frame; _OnUnregister still sees it true.</summary>
        public bool MarkForDelete { get; set; }

        public bool IsRegistered { get; internal set; }

        /// <summary>The scene it came with or was registered in, if any.</summary>
        internal TorqueSceneData Scene { get; set; }

        public TorqueComponentCollection Components
        {
            get { return _components; }
        }

        /// <summary>An unregistered, unnamed copy; each component is a new one of its type filled by its CopyTo.</summary>
        public virtual TorqueObject Clone()
        {
            TorqueObject copy = (TorqueObject)MemberwiseClone();
            copy._name = null;
            copy.Scene = null;
            copy.IsRegistered = false;
            copy.MarkForDelete = false;
            copy._components = new TorqueComponentCollection();
            foreach (TorqueComponent component in _components)
            {
                TorqueComponent clone = (TorqueComponent)Activator.CreateInstance(component.GetType());
                component.CopyTo(clone);
                copy._components.AddComponent(clone);
            }
            copy._OnCloned();
            return copy;
        }

        /// <summary>Lets a subclass drop state the copy must not share.</summary>
        protected virtual void _OnCloned()
        {
        }

        internal virtual void _OnRegistered()
        {
        }

        internal virtual void _OnUnregistered()
        {
        }
    }

    public class TorqueComponentCollection : IEnumerable<TorqueComponent>
    {
        readonly List<TorqueComponent> _components = new List<TorqueComponent>();

        public void AddComponent(TorqueComponent component)
        {
            _components.Add(component);
        }

        /// <summary>The first component of type T, or null.</summary>
        public T FindComponent<T>() where T : class
        {
            foreach (TorqueComponent component in _components)
            {
                T found = component as T;
                if (found != null)
                    return found;
            }
            return null;
        }

        public IEnumerator<TorqueComponent> GetEnumerator()
        {
            return _components.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class TorqueComponent
    {
        public TorqueObject Owner { get; private set; }

        public virtual void CopyTo(TorqueComponent obj)
        {
        }

        protected virtual bool _OnRegister(TorqueObject owner)
        {
            Owner = owner;
            return true;
        }

        protected virtual void _OnUnregister()
        {
        }

        protected virtual void _RegisterInterfaces(TorqueObject owner)
        {
        }

        internal bool Register(TorqueObject owner)
        {
            Owner = owner;
            _RegisterInterfaces(owner);
            return _OnRegister(owner);
        }

        internal void Unregister()
        {
            _OnUnregister();
        }
    }

    public class TorqueObjectType
    {
        /// <summary>The type of an object given none: no bits.</summary>
        internal static readonly TorqueObjectType None = new TorqueObjectType("", 0);

        internal TorqueObjectType(string name, ulong bits)
        {
            Name = name;
            Bits = bits;
        }

        public string Name { get; }
        public ulong Bits { get; }
    }

    public class TorqueObjectDatabase
    {
        readonly List<TorqueObject> _registered = new List<TorqueObject>();
        readonly Dictionary<string, TorqueObject> _named = new Dictionary<string, TorqueObject>();
        readonly Dictionary<string, TorqueObjectType> _types = new Dictionary<string, TorqueObjectType>();

        public static TorqueObjectDatabase Instance { get; internal set; }

        /// <summary>The scene being loaded or played: what is named or registered now belongs to it.</summary>
        internal TorqueSceneData CurrentScene { get; set; }

        internal void SetName(TorqueObject obj)
        {
            if (string.IsNullOrEmpty(obj.Name))
                return;
            _named[obj.Name] = obj;
            JoinScene(obj);
        }

        void JoinScene(TorqueObject obj)
        {
            if (obj.Scene == null && CurrentScene != null)
            {
                obj.Scene = CurrentScene;
                CurrentScene.Objects.Add(obj);
            }
        }

        /// <summary>Unregisters the scene's objects (they are not deleted, so nothing they leave on deletion appears) and forgets its names.</summary>
        internal void Unload(TorqueSceneData scene)
        {
            CurrentScene = null;
            foreach (TorqueObject obj in new List<TorqueObject>(scene.Objects))
            {
                Unregister(obj);
                if (obj.Name != null && _named.TryGetValue(obj.Name, out TorqueObject named) && named == obj)
                    _named.Remove(obj.Name);
                obj.Scene = null;
            }
            scene.Objects.Clear();
        }

        /// <summary>Unregisters every object: the engine that held them is shut down.</summary>
        internal void UnregisterAll()
        {
            CurrentScene = null;
            foreach (TorqueObject obj in _registered.ToArray())
                Unregister(obj);
        }

        /// <summary>Registers the object and its components; false if it was registered already or a component refused.</summary>
        public bool Register(TorqueObject obj)
        {
            if (obj.IsRegistered)
                return false;
            obj.IsRegistered = true;
            _registered.Add(obj);
            SetName(obj);
            JoinScene(obj);
            bool ok = true;
            foreach (TorqueComponent component in obj.Components)
                ok &= component.Register(obj);
            obj._OnRegistered();
            return ok;
        }

        public void Unregister(TorqueObject obj)
        {
            if (!obj.IsRegistered)
                return;
            foreach (TorqueComponent component in obj.Components)
                component.Unregister();
            obj._OnUnregistered();
            obj.IsRegistered = false;
            _registered.Remove(obj);
            if (obj.Name != null && _named.TryGetValue(obj.Name, out TorqueObject named) && named == obj)
                _named.Remove(obj.Name);
            if (obj.Scene != null)
                obj.Scene.Objects.Remove(obj);
            obj.Scene = null;
            if (ProcessList.Instance != null)
                ProcessList.Instance.RemoveObject(obj);
        }

        /// <summary>A registered object of that name first, else the named template; null when none.</summary>
        public T FindObject<T>(string name) where T : class
        {
            foreach (TorqueObject obj in _registered)
                if (obj.Name == name && obj is T)
                    return obj as T;
            TorqueObject named;
            if (name != null && _named.TryGetValue(name, out named))
                return named as T;
            return null;
        }

        /// <summary>Registered objects and named templates of type T.</summary>
        public List<T> FindObjects<T>() where T : class
        {
            List<T> found = FindRegisteredObjects<T>();
            foreach (TorqueObject obj in _named.Values)
                if (!obj.IsRegistered && obj is T)
                    found.Add(obj as T);
            return found;
        }

        public List<T> FindRegisteredObjects<T>() where T : class
        {
            List<T> found = new List<T>();
            foreach (TorqueObject obj in _registered)
                if (obj is T)
                    found.Add(obj as T);
            return found;
        }

        /// <summary>The type of that name, made on first use with the next free bit.</summary>
        public TorqueObjectType GetObjectType(string name)
        {
            TorqueObjectType type;
            if (!_types.TryGetValue(name, out type))
            {
                type = new TorqueObjectType(name, 1ul << _types.Count);
                _types.Add(name, type);
            }
            return type;
        }

        /// <summary>
        /// Unregisters every registered object marked for delete, and those their unregistering
        /// marks in turn; the engine calls it each frame.
        /// </summary>
        public void DeleteMarkedObjects()
        {
            List<TorqueObject> marked;
            while ((marked = _registered.FindAll(o => o.MarkForDelete)).Count > 0)
                foreach (TorqueObject obj in marked)
                    Unregister(obj);
        }
    }

    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Property)]
    public class TorqueXmlSchemaTypeAttribute : Attribute
    {
        public string DefaultValue { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class TorqueXmlSchemaDependencyAttribute : Attribute
    {
        public Type Type { get; set; }
    }

    /// <summary>What a scene load gives back.</summary>
    public class TorqueSceneData
    {
        public TorqueSceneData(string path)
        {
            Path = path;
        }

        public string Path { get; }

        /// <summary>The objects named or registered while it was the current scene.</summary>
        internal HashSet<TorqueObject> Objects { get; } = new HashSet<TorqueObject>();
    }
}
