namespace REX.ModelSynch
{
    /// <summary>
    /// A synchronization module: the bridge between one host program and the reference model.
    /// The caller hands it the host through SetApplicationObject, then asks it to fill a reference
    /// model from the host (LoadRefModel) or to write a reference model into the host
    /// (UpdateRefModel).
    /// </summary>
    public interface ISynchronizationModule
    {
        /// <summary>
        /// The host application object, the host's command data and the caller's context; a module
        /// keeps what its host needs.
        /// </summary>
        void SetApplicationObject(object app, object cd, object rc);

        void SetSynchronizationMode(EnumSynchronizationMode SynMode);

        /// <summary>
        /// Number of stored links between the host document and a reference model.
        /// </summary>
        int LinkCount { get; set; }

        bool LoadLink(int idx, ref ISynchronizationLink link);

        bool SaveLink(int idx, ISynchronizationLink link);

        bool Close();

        /// <summary>
        /// Host model to reference model. otherAppType is the kind of program on the other side of
        /// the synchronization.
        /// </summary>
        bool LoadRefModel(ref ReferenceModel model, ISynchronizationProgress SynchProgress, EnumSynchAppType otherAppType);

        /// <summary>
        /// Reference model to host model.
        /// </summary>
        bool UpdateRefModel(ref ReferenceModel model, ISynchronizationProgress SynchProgress);

        /// <summary>
        /// Opens or activates the host document at the path.
        /// </summary>
        bool ActivateUserDocument(string FilePath);

        /// <summary>
        /// Whether the module exchanges objects other than the reference model's elements.
        /// </summary>
        bool ObjectsAllowed();
    }

    /// <summary>
    /// A stored link between a host document and a reference model, read and written through
    /// ISynchronizationModule.LoadLink/SaveLink.
    /// </summary>
    public interface ISynchronizationLink
    {
    }

    /// <summary>
    /// Progress reporting of a synchronization run, given to the module by the caller.
    /// </summary>
    public interface ISynchronizationProgress
    {
        /// <summary>
        /// Starts a stage; stepCount is the number of Step calls expected in it (0 when unknown).
        /// </summary>
        void SetStage(EnumProgressStage stage, int stepCount = 0);

        /// <summary>
        /// One unit of work of the current stage is done.
        /// </summary>
        void Step();

        /// <summary>
        /// Hides the progress display, e.g. while the module shows a dialog of its own.
        /// </summary>
        void Hide();

        void Show();
    }

    /// <summary>
    /// How the two models are brought together.
    /// </summary>
    public enum EnumSynchronizationMode
    {
        /// <summary>
        /// Both sides are brought to the same state; element types may be mapped interactively.
        /// </summary>
        Synchronize = 0,

        /// <summary>
        /// The model is only read or written, with no interactive mapping.
        /// </summary>
        Transfer = 1
    }

    /// <summary>
    /// The kind of program on the other side of a synchronization.
    /// </summary>
    public enum EnumSynchAppType
    {
        /// <summary>
        /// A building-model (BIM) host.
        /// </summary>
        BIM = 0,

        /// <summary>
        /// A structural-analysis program: it takes members with sections, not floors, walls or
        /// openings.
        /// </summary>
        StructAnal = 1,

        /// <summary>
        /// A steel-detailing drawing program.
        /// </summary>
        SteelDetailing = 2,

        /// <summary>
        /// A formwork-detailing drawing program.
        /// </summary>
        FormworkDetailing = 3
    }

    /// <summary>
    /// Stages of a synchronization run, for progress reporting. The modules name the stages
    /// differently; names that mean the same stage share one value.
    /// </summary>
    public enum EnumProgressStage
    {
        /// <summary>
        /// Reading the section types used by the host model.
        /// </summary>
        NUM_1 = 1,

        /// <summary>
        /// Reading the materials used by the host model.
        /// </summary>
        NUM_2 = 2,

        /// <summary>
        /// Reading the host model's elements into the reference model.
        /// </summary>
        GeometryLoad = 3,
        Elements = GeometryLoad,
        NUM_3A = GeometryLoad,

        /// <summary>
        /// Creating in the host the section types the reference model uses.
        /// </summary>
        eCREATING_SECTIONS = 4,

        /// <summary>
        /// Creating in the host the materials the reference model uses.
        /// </summary>
        eCREATING_MATERIALS = 5,

        /// <summary>
        /// Writing the reference model's elements into the host.
        /// </summary>
        eUPDATING = 6,
        Objects = eUPDATING,
        REX_SYSTEM_PREPARING_UPDATE = eUPDATING
    }
}
