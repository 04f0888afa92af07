/*
 * A stand-in for the Fortran library DLL1.dll that TimeBaseCorrection (006, TBC.vb) calls: testm, tbdseq
 * and tbcseq. Mono loads this shared library in its place through the dllmap in TimeBaseCorrection.exe.config.
 * It does the plain job the callers need: tbdseq estimates the time-base distortion of the scope from the
 * quadrature pair (I, Q) recorded at the measurement frequency, tbcseq moves the measured waveform onto the
 * corrected time base and interpolates it onto the requested time grid. Harmonics, blocks, auxiliary
 * frequencies and the voltage-to-jitter ratio are taken but not used.
 *
 * Every array comes ByRef from Visual Basic, so each arrives as a pointer to the array's data pointer;
 * scalars arrive by reference.
 */
#include <math.h>
#include <stdio.h>

/* Interface check called before each run: the value is left as it is. */
void testm(double *a) { (void)a; }

/* Linear interpolation of (x, y), x ascending, at xi; the end segments are continued outside. */
static double interp(const double *x, const double *y, int n, double xi)
{
    int j = 0;
    while (j < n - 2 && xi > x[j + 1]) j++;
    if (x[j + 1] == x[j]) return y[j];
    return y[j] + (xi - x[j]) * (y[j + 1] - y[j]) / (x[j + 1] - x[j]);
}

/*
 * Time-base distortion: the phase of (I, Q), unwrapped, gives the true time of each sample as
 * (phase - phase0) / (2 pi MeasFreq), with phase0 the mean offset from the nominal times.
 * TBDTimes[k] = ScopeTimes[k] - true time. The estimate is also written to the file named in IntFile.
 */
void tbdseq(double **TBDTimes, double **ScopeTimes, double **ScopeI, double **ScopeQ,
            double **Aux1I, double **Aux2I, double **Aux1Q, double **Aux2Q,
            double *VoltageToJitterRatio, double *AuxFreq1, double *AuxFreq2, double *MeasFreq,
            int *NumberOfRows, int *NumberPointsPerBlock, int *NumberOfHarmonics, int **IntFile)
{
    int n = *NumberOfRows, k;
    double *t = *ScopeTimes, *I = *ScopeI, *Q = *ScopeQ, *tbd = *TBDTimes;
    double w = 2 * M_PI * *MeasFreq, mi = 0, mq = 0, prev = 0, turns = 0, phase0 = 0;
    char path[257];
    FILE *f;

    for (k = 0; k < n; k++) { mi += I[k] / n; mq += Q[k] / n; }
    for (k = 0; k < n; k++) {
        double p = atan2(Q[k] - mq, I[k] - mi);
        if (k > 0 && p - prev > M_PI) turns -= 2 * M_PI;
        if (k > 0 && p - prev < -M_PI) turns += 2 * M_PI;
        prev = p;
        tbd[k] = p + turns;                     /* unwrapped phase for now */
        phase0 += (tbd[k] - w * t[k]) / n;
    }
    for (k = 0; k < n; k++) tbd[k] = t[k] - (tbd[k] - phase0) / w;

    for (k = 0; k < 256; k++) path[k] = (char)(*IntFile)[k];
    path[256] = 0;
    for (k = 255; k >= 0 && path[k] == ' '; k--) path[k] = 0;
    for (k = 0; path[k]; k++) if (path[k] == '\\') path[k] = '/';
    f = fopen(path, "w");
    if (f) {
        for (k = 0; k < n; k++) fprintf(f, "%.15g\t%.15g\n", t[k], tbd[k]);
        fclose(f);
    }
}

/*
 * Time-base correction: the samples belong at ScopeTimes - TBDTimes. ScopeVoltagesInter gets the waveform
 * at the nominal scope times, NewTimeBase the waveform at StartTime + j * TimeStep, j = 0 .. NumberOfTimeGridPoints - 1.
 */
void tbcseq(double **TBDTimes, double **ScopeVoltages, double **ScopeTimes, double **ScopeI, double **ScopeQ,
            double *VoltageToJitterRatio, double *MeasFreq, int *NumberOfRows, int *NumberPointsPerBlock,
            int *NumberOfHarmonics, double *StartTime, double *TimeStep, int *NumberOfTimeGridPoints,
            double **NewTimeBase, double **ScopeVoltagesInter)
{
    int n = *NumberOfRows, k;
    double tc[n];

    for (k = 0; k < n; k++) tc[k] = (*ScopeTimes)[k] - (*TBDTimes)[k];
    for (k = 0; k < n; k++) (*ScopeVoltagesInter)[k] = interp(tc, *ScopeVoltages, n, (*ScopeTimes)[k]);
    for (k = 0; k < *NumberOfTimeGridPoints; k++)
        (*NewTimeBase)[k] = interp(tc, *ScopeVoltages, n, *StartTime + k * *TimeStep);
}
