// Host stand-in: Autodesk.AutoCAD.Runtime.ProgressMeter, the host's status-bar progress meter; here it reports
// its caption and its end on the command line.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    public partial class ProgressMeter : DisposableWrapper
    {
        private int limit, position;
        public virtual void Start() { position = 0; }
        public virtual void Start(string displayString) { Start(); StandIn.CommandLine.Write(displayString + "\n"); }
        public virtual void SetLimit(int max) { limit = max; }
        public virtual void MeterProgress() { position++; }
        public virtual void Stop() { StandIn.CommandLine.Write($"[progress {position}/{limit}]\n"); }
    }
}
