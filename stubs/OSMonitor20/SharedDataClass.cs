// Stands in for the shared data of the OSMonitor20 COM server, which can't be had here. The
// service's state outlives one run of OSRun, so its values are kept in a small file in the temp
// folder: State, Paused, ShutDown and ReadConfig, as whole numbers on one line.
namespace OSMonitor20 {
    using System;
    using System.IO;

    internal sealed class SharedDataClass : _SharedData {

        private readonly string m_Path = Path.Combine(Path.GetTempPath(), "OSMonitor20.state");

        private int[] Read() {
            return File.Exists(m_Path) ? Array.ConvertAll(File.ReadAllText(m_Path).Split(' '), int.Parse) : new int[4];
        }

        // Written whole to a file of its own, then moved over the old one, so that another
        // process never reads it half written.
        private void Write(int index, int value) {
            int[] values = Read();
            values[index] = value;
            string temp = m_Path + "." + Environment.ProcessId;
            File.WriteAllText(temp, string.Join(" ", values));
            File.Move(temp, m_Path, true);
        }

        public OSMgrStateEnum get_State() => (OSMgrStateEnum)Read()[0];

        public void set_State(ref OSMgrStateEnum value) => Write(0, (int)value);

        public bool get_Paused() => Read()[1] != 0;

        public void set_Paused(ref bool value) => Write(1, value ? 1 : 0);

        public bool get_ShutDown() => Read()[2] != 0;

        public void set_ShutDown(ref bool value) => Write(2, value ? 1 : 0);

        public bool get_ReadConfig() => Read()[3] != 0;

        public void set_ReadConfig(ref bool value) => Write(3, value ? 1 : 0);
    }
}
