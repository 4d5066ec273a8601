/*
 * Drives TSManager against an analysis model built in-process through Host. Each test inserts
 * nodes, bars, load groups and loads with the analysis API, calls ReadAnalysis, HightSelObject,
 * UpdateAnalMembers or WriteAnalysis, and then inspects the pools and model objects. Every manager
 * call that may open a window goes through Run, which queues it on one STA background thread and
 * waits at most thirty seconds, so a blocked message box fails the test instead of hanging it.
 * TSManager.INST and Host's open model are shared across tests, so tests reopen Host before
 * building a model and test parallelization is switched off.
 */
using System;
using System.Linq;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Threading;
using Tekla.Structures;
using Tekla.Structures.Analysis;
using Tekla.Structures.Geometry3d;
using TS2017;
using TSCommon.Object;
using Xunit;
using Beam = Tekla.Structures.Model.Beam;
using Identifier = Tekla.Structures.Identifier;
using SubType = Tekla.Structures.Analysis.AnalysisSubSection.AnalysisSubSectionTypeEnum;

// The stand-in's open model is one per process.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TSCommon.Tests
{
    public class TSManagerTests
    {
        /// <summary>
        /// The analysis model name given to every inserted node, part, load group and load. The
        /// update test also sets TSManager.ModelName to it.
        /// </summary>
        private const string Anl = "Frame";

        // TSManager shows progress windows and, on an exception, a modal message box: every call
        // runs on one window thread (the windows belong to it), with a time-out.
        private static readonly BlockingCollection<Action> jobs = new BlockingCollection<Action>();

        /// <summary>
        /// Starts the single consumer thread the first time the class is used. It is a background
        /// thread so that a stuck job cannot keep the process alive, and it uses the STA apartment
        /// that window code expects.
        /// </summary>
        static TSManagerTests()
        {
            // GetConsumingEnumerable blocks while the queue is empty and yields jobs in the order
            // they were added, so jobs run one at a time.
            var thread = new Thread(() => { foreach (var job in jobs.GetConsumingEnumerable()) job(); });
            thread.IsBackground = true;
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
        }

        /// <summary>
        /// Queues the job and blocks until it reports back. The result or exception is captured on
        /// the worker thread and read here only after done is set, so an exception from TSManager
        /// fails the calling test through Assert.Null instead of being lost on the worker.
        /// </summary>
        private static T Run<T>(Func<T> job)
        {
            T result = default(T);
            Exception error = null;
            var done = new ManualResetEventSlim();
            // Set runs after both the try and the catch, so the wait ends whether the job returned
            // or threw.
            jobs.Add(() => { try { result = job(); } catch (Exception e) { error = e; } done.Set(); });
            // After a time-out the job may still be running, and every later job queues behind it.
            Assert.True(done.Wait(30000), "timed out: a message box may be open");
            Assert.Null(error);
            return result;
        }

        /// <summary>
        /// The node lies on the X axis at x, with Y and Z left at zero.
        /// </summary>
        private static AnalysisNode AddNode(double x)
        {
            var node = new AnalysisNode { AnalysisModelName = Anl, Position = new Vector { X = x } };
            node.Insert();
            return node;
        }

        /// <summary>
        /// Names the section from its type and height, so HSection with 300 gives "HSection300".
        /// The section is not inserted on its own; it travels with the bar that uses it.
        /// </summary>
        private static AnalysisCrossSection Profile(int id, SubType type, double h, double b, double tw, double tf)
        {
            var profile = new AnalysisCrossSection { ID = new Identifier(id), Name = type + h.ToString() };
            profile.AnalysisSubSections.Add(new AnalysisSubSection { Type = type, H = h, B = b, TW = tw, TF = tf });
            return profile;
        }

        // A beam in the model and its analysis part: one bar, steel, a member (memberId, memberId + 1, ...)
        // between each two positions that follow each other.
        private static Beam AddBar(int memberId, AnalysisNode start, AnalysisNode end, AnalysisCrossSection profile, params AnalysisNode[] more)
        {
            var beam = new Beam();
            beam.Insert();
            var bar = new AnalysisBar { AnalysisType = (int)AnalysisEntity.TypeEnum.ANALYSIS_TYPE_BEAM, ProfileStart = profile };
            // Positions are start, end, then the extra nodes. A bar with k extra nodes therefore
            // has k + 2 positions and, from the loop below, k + 1 members.
            foreach (var node in new[] { start, end }.Concat(more))
                bar.Positions.Add(new AnalysisPosition { Node = node });
            // The loop runs from 0 to more.Length inclusive. For example, AddBar(31, n0, n1, p,
            // n1, n3) gives positions n0, n1, n1, n3 and members 31, 32, 33.
            for (int i = 0; i <= more.Length; i++)
                bar.Members.Add(new AnalysisMember { ID = new Identifier(memberId + i) });
            // PartID is the identifier of the beam inserted above, so the analysis part refers
            // back to that model beam. The up direction is +Z.
            var part = new AnalysisPart { AnalysisModelName = Anl, PartID = beam.Identifier, UpDirection = new Vector { Z = 1 } };
            // ReadAnalysis reports this S235 steel with ModulusOfElasticity 210000 as YoungModulus
            // 0.21 and Category 3.
            part.Material = new AnalysisMaterial
            {
                ID = new Identifier(5), Name = "S235", MaterialType = AnalysisMaterial.MaterialTypeEnum.STEEL,
                ModulusOfElasticity = 210000, Density = 7850
            };
            part.AnalysisBars.Add(bar);
            part.Insert();
            return beam;
        }

        /// <summary>
        /// Opens Host and builds the model most tests share: nodes at X 0 and 6000, one H300 bar
        /// with member 11 between them, a fixed first node, load group 21 "Dead", and one member
        /// load on member 11. It returns both nodes so tests can add bars or compare IDs.
        /// </summary>
        private static AnalysisNode[] OpenSmallModel()
        {
            Host.Open();
            new AnalysisModel { AnalysisModelName = Anl }.Insert();
            var nodes = new[] { AddNode(0), AddNode(6000) };
            // All six support directions of the first node are set to FIXED.
            for (int i = 0; i < 6; i++)
                nodes[0].Support.Support[i] = AnalysisSupport.SupportEnum.FIXED;
            AddBar(11, nodes[0], nodes[1], Profile(7, SubType.HSection, 300, 150, 6.5, 9));
            new Tekla.Structures.Analysis.AnalysisLoadGroup
            {
                AnalysisModelName = Anl, ID = new Identifier(21), Name = "Dead",
                Type = (int)TSCommon.Object.AnalysisLoadGroup.LoadGroupTypeEnum.LOADM_PERMANENT_LOAD_EC,
                Direction = (int)TSCommon.Object.AnalysisLoadGroup.LoadGroupDirectionEnum.DIRECTION_NEGATIVE_Z
            }.Insert();
            new Tekla.Structures.Analysis.AnalysisDecomposedMemberLoad
            {
                // The load finds its member and its group by ID only, through 11 and 21.
                AnalysisModelName = Anl, ObjectAttachedToID = new Identifier(11), ModelLoadGroupID = new Identifier(21),
                CSCode = 1, StartDistance = 1000, EndDistance = 2000, StartValue = -5, EndValue = -5
            }.Insert();
            return nodes;
        }

        [Fact]
        public void ReadAnalysis_FillsThePoolsFromTheOpenAnalysisModel()
        {
            var nodes = OpenSmallModel();
            // A bar through 1-2-2-3: only its zero-length member 32 is dropped.
            var n3 = AddNode(9000);
            AddBar(31, nodes[0], nodes[1], Profile(7, SubType.HSection, 300, 150, 6.5, 9), nodes[1], n3);

            // Return code 1 is what every successful read gives in these tests.
            Assert.Equal(1, Run(() => TSManager.INST.ReadAnalysis()));

            var pool = TSManager.INST.m_CAnlEntity.m_TsTeklaPool;
            // Three nodes, because nodes[1] appears twice in the second bar but is pooled only
            // once.
            Assert.Equal(3, pool.m_TsNodePool.Count);
            // Member 32 runs from nodes[1] to nodes[1], so its length is zero and its pool slot
            // stays null.
            Assert.Null(pool.m_TsMembPool[32]);
            var last = Assert.IsType<Member>(pool.m_TsMembPool[33]);
            Assert.Equal(new[] { nodes[1].ID.ID, n3.ID.ID }, new[] { last.StartNodeID, last.EndNodeID });
            Assert.Equal(6000, ((Node)pool.m_TsNodePool[nodes[1].ID.ID]).Pos.X);
            var support = (Node)Assert.Single(pool.m_TsConstraintPool.Values.Cast<Node>());
            Assert.Equal(nodes[0].ID.ID, support.ID);
            // FIXED in all six directions reads back as 1 in each Supports entry.
            Assert.All(support.Supports, s => Assert.Equal(1, s));

            var member = (Member)pool.m_TsMembPool[11];
            Assert.Equal(nodes[0].ID.ID, member.StartNodeID);
            Assert.Equal(nodes[1].ID.ID, member.EndNodeID);
            Assert.Empty(pool.m_TsFrameRlsPool);
            // The member's SectID and MatID are keys into m_TSSect and m_TSMat.
            var section = ((SectPro)pool.m_TSSect[member.SectID]).RegularSect;
            Assert.Equal("H", section.Type);
            Assert.Equal(new[] { 300, 150, 6.5, 9 }, section.SizeI.Take(4));
            var material = (Material)pool.m_TSMat[member.MatID];
            Assert.Equal("S235", material.Name);
            Assert.Equal(3, material.Category);
            Assert.Equal(0.21, material.YoungModulus, 9);

            var loads = TSManager.INST.m_LoadMgr;
            Assert.Equal(LoadGroup.LoadGroupType.EUROCODE_PERMANENT_LOAD, ((LoadGroup)loads.m_TsLoadGroupPool[21]).Type);
            var load = (MemberLoad)Assert.Single(loads.m_TsMembLoadPool.Values.Cast<MemberLoad>());
            Assert.Equal(11, load.BeamId);
            Assert.Equal("Dead", load.LoadGroup.Name);
            Assert.Equal(1, load.CSCode);
            Assert.Equal(1000, load.StartDistance);
            // The model's EndDistance of 2000 is read back as 4000 here.
            Assert.Equal(4000, load.EndDistance);
            Assert.Equal(-5, load.StartValue);
            // GetNodeByModelId returns the very Node object held in the node pool.
            Assert.Same(pool.m_TsNodePool[nodes[1].ID.ID], loads.GetNodeByModelId(nodes[1].ID.ID));
        }

        [Fact]
        public void ReadAnalysis_ReportsNoConnectionAndNoAnalysisModel()
        {
            // With Host closed the read returns 2; reopened but with no analysis model inserted,
            // it returns 3.
            Host.Close();
            Assert.Equal(2, Run(() => TSManager.INST.ReadAnalysis()));
            Host.Open();
            Assert.Equal(3, Run(() => TSManager.INST.ReadAnalysis()));
        }

        [Fact]
        public void HightSelObject_SelectsThePartsOfReadMembers()
        {
            OpenSmallModel();
            Assert.Equal(1, Run(() => TSManager.INST.ReadAnalysis()));

            // Member 99 was never read, so only member 11's beam ends up selected. The 0 only
            // gives Run a value to return.
            Run(() => { TSManager.INST.HightSelObject(new List<int> { 11, 99 }); return 0; });

            Assert.Same(TSManager.INST.GetTeklaBeam(11), Assert.Single(Host.Selected.Cast<object>()));
        }

        [Fact]
        public void ReadAnalysis_TurnsEachMemberByItsOwnSectionType()
        {
            Host.Open();
            new AnalysisModel { AnalysisModelName = Anl }.Insert();
            var n = new[] { AddNode(0), AddNode(1000), AddNode(2000), AddNode(3000) };
            // Bars 1 and 3 share the same channel profile object, so when bar 3 is read its
            // section already exists.
            var channel = Profile(8, SubType.Tapered, 200, 75, 6, 9);
            AddBar(1, n[0], n[1], channel);
            AddBar(2, n[1], n[2], Profile(7, SubType.HSection, 300, 150, 6.5, 9));
            AddBar(3, n[2], n[3], channel);

            Assert.Equal(1, Run(() => TSManager.INST.ReadAnalysis()));

            // GetMember looks members up by their analysis member ID.
            var manager = TSManager.INST.m_CAnlEntity;
            // A horizontal channel is turned by 180 degrees, also when its section was made before.
            Assert.Equal(new[] { 180.0, 0.0, 180.0 }, new[] { 1, 2, 3 }.Select(id => manager.GetMember(id).BetaAngle));
        }

        [Fact]
        public void UpdateAnalMembers_WritesBackAMemberWhoseNumberIsNotItsId()
        {
            var nodes = OpenSmallModel();
            Assert.Equal(1, Run(() => TSManager.INST.ReadAnalysis()));
            // ModelName and BeforeWrite are both set before the out pool is filled.
            TSManager.INST.ModelName = Anl;
            TSManager.INST.BeforeWrite();
            var pool = TSManager.INST.m_CAnlEntity.m_TsOutPool;
            pool.m_TSMat[2] = new Material { ID = 2, Name = "S355", Category = 3 };
            // ID 11 is the member's model key, while Number 1 differs from it. UPDATA_MATL marks
            // this as a material update.
            pool.m_TsMembPool[11] = new Member
            {
                ID = 11, Number = 1, StartNodeID = nodes[0].ID.ID, EndNodeID = nodes[1].ID.ID, MatID = 2, UpType = UPDateEnum.UPDATA_MATL
            };
            // The pinned node's supports 1,1,1,0,0,0 write back so that Support[2] on nodes[1] is
            // FIXED.
            var pinned = new Node { ID = nodes[1].ID.ID, Supports = new List<int> { 1, 1, 1, 0, 0, 0 } };
            pool.m_TsConstraintPool[pinned.ID] = pinned;

            Assert.True(Run(() => TSManager.INST.m_CAnlEntity.UpdateAnalMembers()));

            Assert.Equal("S355", TSManager.INST.GetTeklaBeam(11).Material.MaterialString);
            Assert.Equal(AnalysisSupport.SupportEnum.FIXED, nodes[1].Support.Support[2]);

            // A member the model never held makes the model call throw: the update reports failure.
            pool.m_TsMembPool[12] = new Member { ID = 12, Number = 2, MatID = 2, UpType = UPDateEnum.UPDATA_MATL };
            // This failure shows up as a false return value, not as an exception reaching Run.
            Assert.False(Run(() => TSManager.INST.m_CAnlEntity.UpdateAnalMembers()));
        }

        [Fact]
        public void WriteAnalysis_InsertsNewPoolMembersAsBeams()
        {
            Host.Open();
            new AnalysisModel { AnalysisModelName = Anl }.Insert();
            // BeforeWrite runs here on a fresh model with no ReadAnalysis before it.
            TSManager.INST.BeforeWrite();
            var pool = TSManager.INST.m_CAnlEntity.m_TsOutPool;
            var end = new Node { ID = 2 };
            end.Pos.X = 5000;
            pool.m_TsNodePool[1] = new Node { ID = 1 };
            pool.m_TsNodePool[2] = end;
            pool.m_TSMat[1] = new Material { ID = 1, Name = "S355", Category = 3 };
            // The H type with sizes 400,200,8,13 is written as profile "B_WLD_A400*200*8*13"; the
            // name WH400 does not appear in it.
            var sect = new SectPro { ID = 1, OffSet = T_SectOffset.CENTER_CENTER };
            sect.RegularSect.Name = "WH400";
            sect.RegularSect.Type = "H";
            new[] { 400, 200, 8, 13.0 }.CopyTo(sect.RegularSect.SizeI, 0);
            pool.m_TSSect[1] = sect;
            // Member 1, marked UPDATA_NEW, becomes the single beam. Member 2 is marked UPDATA_SECT
            // and adds no second beam.
            pool.m_TsMembPool[1] = new Member { ID = 1, StartNodeID = 1, EndNodeID = 2, MatID = 1, SectID = 1, UpType = UPDateEnum.UPDATA_NEW };
            pool.m_TsMembPool[2] = new Member { ID = 2, StartNodeID = 1, EndNodeID = 2, MatID = 1, SectID = 1, UpType = UPDateEnum.UPDATA_SECT };

            Assert.True(Run(() => TSManager.INST.WriteAnalysis()));

            var beam = Assert.Single(Host.Objects.OfType<Beam>());
            Assert.Equal("B_WLD_A400*200*8*13", beam.Profile.ProfileString);
            Assert.Equal("S355", beam.Material.MaterialString);
            Assert.Equal(5000, beam.EndPoint.X);
            // Host counts two commits during this write.
            Assert.Equal(2, Host.Commits);
        }
    }
}
