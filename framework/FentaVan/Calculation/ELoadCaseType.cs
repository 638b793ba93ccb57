namespace FentaVan.Calculation
{
    /// <summary>
    /// The kind of a load case inside a combination. The design codes name the same three kinds
    /// in their own words: a permanent case always acts, a variable case acts only where it is
    /// unfavourable, and of the exclusive cases of one kind at most one acts (the worst).
    /// 0 is permanent and 1 variable, as callers also pass the bare numbers.
    /// </summary>
    public enum ELoadCaseType
    {
        // permanent: always acts
        Permanent = 0,
        // variable: acts where unfavourable
        Variable = 1,
        Normal,
        PermanentEG,
        PermanentLoad,
        PermanentLoadG,
        PermanentAction,
        Dead,
        Selfweight,
        Gc,
        Constant,
        Dauerlast,
        General,
        lcGravitation,
        Anything,
        Leit,
        Live,
        lcLive,
        peq,
        OtherAction,
        Transient,
        TransientER,
        ImposedLoad,
        WithDuration,
        LiveLoadAction,
        Freie,
        Rheological,
        Temporary,
        gleichzeitige_Nutzlast,
        IntrinsicTransientLoadQ,
        LoadCase,
        // exclusive: at most one case of the same kind acts
        TransientEX,
        Traffic,
        Fatigue,
        Temperature,
        HorizontalLoad,
        LiveTwo,
        Variable_N_FFT,
        PointInTimeDependentLoadCase,
        VariableWithDominantLeadingFactor,
        schwere_Nutzlast,
    }
}
