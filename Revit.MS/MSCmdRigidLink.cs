using System.Collections;
using System.IO;

namespace Revit.MS
{
	/// <summary>
	/// One master node with a growing list of slave nodes, written as a single row; every DOF digit
	/// is 1 by default.
	/// </summary>
	public struct RigidLink
	{
		public int iMNode;			// master node
		public string sDOF;			// degree of freedom
		public ArrayList iArrSNode;     // slave nodes
		public string sGroup;

		public RigidLink(int iMNode, int iSNode)
		{
			sDOF = "111111";
			this.iMNode = iMNode;
		    iArrSNode = new ArrayList();
			iArrSNode.Add(iSNode);
			sGroup = "";
		}
	}

	public class MSCmdRigidLink: MSCmdBase
	{
		protected ArrayList		m_cmdData;

		public MSCmdRigidLink(string cmdName, string cmdComment, string cmdDesc):
			base(cmdName, cmdComment, cmdDesc)
		{
			m_cmdData = new ArrayList();
		}

        // Add new rigid link based on Master node and Slave Node int value
        // the currently added slave checks to see if it is equal to the master nodes.
        // if so then returns. Then checks if the Slave node already exists and if so returns.
        // Finally if the above afformentioned conditions aren't satisfied then a new
        // rigid link is created.
        public void addRigidLink(int iMNode, int iSNode)
        {
            // RigidLink is a struct, but iArrSNode is a shared ArrayList, so adding to it through
            // the foreach copy changes the stored entry.
            foreach (RigidLink m in m_cmdData)
            {
                // Only the first entry with this master is extended; the new slave is appended
                // unless already present.
                if (iMNode == m.iMNode)  // if new master exists as master
                {
                    foreach (int n in m.iArrSNode)  
                    {
                        if (iSNode == n)	// and the new slave exists as a slave
                            return;
                    }
                    m.iArrSNode.Add(iSNode);    // else add it
                    return;
                }

                foreach (int n in m.iArrSNode)
                {
                    // A reversed pair whose master is a slave of this entry and whose slave is
                    // this entry's master is skipped, so A-B and B-A give one link.
                    if (n == iMNode && iSNode == m.iMNode)	// if master is a new slave
                        return;
                }
            }
            // Reached when no entry has this master and no reversed pair exists; nothing stops
            // iMNode from equalling iSNode here.
            m_cmdData.Add(new RigidLink(iMNode, iSNode));
        }

		public override void writeCmd(StreamWriter sw)
		{
			if (m_cmdData.Count == 0)    
				return;

			// *RIGID
			sw.WriteLine("*{0}  ; {1}", m_cmdName, m_cmdComment);
			sw.WriteLine(m_cmdDesc);

			foreach (RigidLink m in m_cmdData) 
			{
				// Row layout: master, DOF, space-separated slaves, then group.
				sw.Write("   {0},  {1},", m.iMNode, m.sDOF);
				foreach (int n in m.iArrSNode)
					sw.Write(" {0}",n);

				sw.WriteLine(",  {0}", m.sGroup);
			}
			sw.WriteLine(" ");
		}
	}
}
