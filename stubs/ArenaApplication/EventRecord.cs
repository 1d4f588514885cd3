// Part of the simulation program's stand-in: the animation events of a run as records in the binary layout of
// playback files (version 559): the int32 event code, then the event's int32 and float64 fields.
using System.IO;

namespace ArenaApplication
{
    /// <summary>
    /// Each factory gives Make a writer callback, which Make runs on a BinaryWriter over a new
    /// MemoryStream before returning the bytes; Ints serves all-int32 records, while Status and
    /// Transfer mix doubles with fixed zero fields.
    /// </summary>
    internal static class EventRecord
    {
        public static byte[] TimeAdvance(double tnow, double duration) { return Make(w => { w.Write(0); w.Write(tnow); w.Write(duration); }); }
        public static byte[] SetAttribute(int entity, int picture, int entityType) { return Ints(1, entity, picture, entityType); }
        public static byte[] Status(int objId, double value, int index, double tnow) { return Make(w => { w.Write(2); w.Write(objId); w.Write(0); w.Write(value); w.Write(index); w.Write(tnow); }); }
        public static byte[] InsertInQueue(int entity, int queue, int rank) { return Ints(3, entity, queue, rank); }
        public static byte[] RemoveFromQueue(int entity, int queue) { return Ints(4, entity, queue); }
        public static byte[] ChgResourceState(int resource, int state) { return Ints(7, resource, state); }
        public static byte[] ChgResourceEntity(int resource, int entity, int units) { return Ints(8, resource, entity, units); }
        public static byte[] Station(int entity, int station) { return Ints(9, entity, station, 0, 0); }
        public static byte[] DisposeEntity(int entity) { return Ints(20, entity); }
        public static byte[] InitResource(int resource, int state) { return Ints(23, resource, state); }

        public static byte[] Transfer(int entity, int begin, int end, double duration, int block)
        {
            return Make(w => { w.Write(10); w.Write(entity); w.Write(begin); w.Write(end); w.Write(duration); w.Write(0); w.Write(0); w.Write(0); w.Write(block); w.Write(0.0); });
        }

        private static byte[] Ints(params int[] values)
        {
            return Make(w => { foreach (int v in values) w.Write(v); });
        }

        private static byte[] Make(System.Action<BinaryWriter> write)
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter w = new BinaryWriter(ms);
            write(w);
            w.Flush();
            return ms.ToArray();
        }
    }
}
