/* Stand-in for mdprem in the vendor's mnlwrapper.dll: the MDPREF perceptual map used by the add-in's
 * Positioning analysis (Connect.WrapMDPREM).  It reads the rating and preference files RunPositioning
 * writes, takes the singular value decomposition of the attribute x object ratings (each attribute
 * centred over the objects), and writes the listing and diagnostics files that
 * Positioning.getPositioningDataFromDia2 / getPositioningDataFromDia parse.
 *
 * Input (tab-separated, one record a line):
 *   datfile : line 1 = <corner>\t<object 1>\t...\t<object ns>; then np lines <attribute>\t<ns ratings>
 *   preffile: nrw lines <row name>\t<ns preference scores> (higher = preferred; read when ipref <> 0)
 * Map: Xc = U S V' (np x ns).  Object j sits at V(j,k) s(k) / s(1); attribute i points to U(i,k);
 *   so attribute . object = rank-nf Xc(i,j) / s(1).  Preference row r gets the least-squares vector
 *   model direction in that space, drawn with length sqrt(R^2).
 * Output:
 *   outfn (listing): header; nrw lines " name x y [z]" (preference vectors); ns object lines and np
 *     attribute lines with the label in chars 2-15 and x, y, z in chars 22-28, 33-39, 44-50.
 *   diafn (diagnostics): line 8 = variance explained per dimension (fractions); a line holding
 *     "Attribute/Object", a rule, np lines " name mean variance explained" from line 16; with
 *     preferences " Diagnostics for preference map (Metric vector model)", five lines, nrw lines
 *     " id totalVariance proportionExplained", and the summary " cases averageFit averageVAF" as the
 *     second-to-last line.
 *   svdout: the singular values s(1..min(np,ns)).
 * scratch1/scratch2, len, ityp, iflogic and clsid are accepted and not needed here.  Returns 0 and
 * *ierr = 0 on success, else the error code (1 input, 2 data, 3 output). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>

#define MDP_LINE 65536

static void mdp_log(const char *logfile, const char *msg)
{
    FILE *f;
    if (logfile == NULL || *logfile == 0) return;
    f = fopen(logfile, "a");
    if (f == NULL) return;
    fprintf(f, "mdprem: %s\n", msg);
    fclose(f);
}

/* label without blanks, at most 14 characters (the listing's fixed field) */
static void mdp_label(char *dst, const char *src, int width)
{
    int i = 0;
    while (*src == ' ') src++;
    for (; src[i] && i < width; i++) dst[i] = (src[i] == ' ' || src[i] == '\t') ? '_' : src[i];
    while (i > 0 && dst[i - 1] == '_') i--;
    if (i == 0) dst[i++] = '_';
    dst[i] = 0;
}

/* splits a tab-separated line in place; returns the number of fields */
static int mdp_split(char *line, char **fields, int max)
{
    int n = 0;
    char *p = line;
    char *e = line + strlen(line);
    while (e > line && (e[-1] == '\n' || e[-1] == '\r')) *--e = 0;
    while (n < max) {
        fields[n++] = p;
        p = strchr(p, '\t');
        if (p == NULL) break;
        *p++ = 0;
    }
    return n;
}

static double mdp_num(const char *s)
{
    return (s == NULL || *s == 0) ? 0.0 : strtod(s, NULL);
}

/* Jacobi eigenvalues of symmetric a (n x n, destroyed); v = eigenvectors in columns, sorted by
 * decreasing eigenvalue */
static void mdp_jacobi(double *a, int n, double *d, double *v)
{
    int i, j, k, p, q, sweep;
    for (i = 0; i < n; i++)
        for (j = 0; j < n; j++) v[i * n + j] = (i == j) ? 1.0 : 0.0;
    for (sweep = 0; sweep < 100; sweep++) {
        double off = 0.0;
        for (p = 0; p < n; p++)
            for (q = p + 1; q < n; q++) off += a[p * n + q] * a[p * n + q];
        if (off < 1e-22) break;
        for (p = 0; p < n; p++)
            for (q = p + 1; q < n; q++) {
                double apq = a[p * n + q], theta, t, c, s;
                if (fabs(apq) < 1e-300) continue;
                theta = (a[q * n + q] - a[p * n + p]) / (2.0 * apq);
                t = (theta >= 0 ? 1.0 : -1.0) / (fabs(theta) + sqrt(theta * theta + 1.0));
                c = 1.0 / sqrt(t * t + 1.0);
                s = t * c;
                for (k = 0; k < n; k++) {
                    double akp = a[k * n + p], akq = a[k * n + q];
                    a[k * n + p] = c * akp - s * akq;
                    a[k * n + q] = s * akp + c * akq;
                }
                for (k = 0; k < n; k++) {
                    double apk = a[p * n + k], aqk = a[q * n + k];
                    a[p * n + k] = c * apk - s * aqk;
                    a[q * n + k] = s * apk + c * aqk;
                }
                for (k = 0; k < n; k++) {
                    double vkp = v[k * n + p], vkq = v[k * n + q];
                    v[k * n + p] = c * vkp - s * vkq;
                    v[k * n + q] = s * vkp + c * vkq;
                }
            }
    }
    for (i = 0; i < n; i++) d[i] = a[i * n + i];
    for (i = 0; i < n; i++) {            /* selection sort, decreasing */
        int m = i;
        for (j = i + 1; j < n; j++) if (d[j] > d[m]) m = j;
        if (m != i) {
            double t = d[i]; d[i] = d[m]; d[m] = t;
            for (k = 0; k < n; k++) { t = v[k * n + i]; v[k * n + i] = v[k * n + m]; v[k * n + m] = t; }
        }
    }
}

/* solves the k x k system m x = b (Gaussian elimination, partial pivoting); near-singular pivots
 * give 0 for that unknown */
static void mdp_solve(double *m, double *b, double *x, int k)
{
    int i, j, r;
    for (i = 0; i < k; i++) {
        int piv = i;
        for (r = i + 1; r < k; r++) if (fabs(m[r * k + i]) > fabs(m[piv * k + i])) piv = r;
        if (piv != i) {
            double t;
            for (j = 0; j < k; j++) { t = m[i * k + j]; m[i * k + j] = m[piv * k + j]; m[piv * k + j] = t; }
            t = b[i]; b[i] = b[piv]; b[piv] = t;
        }
        if (fabs(m[i * k + i]) < 1e-12) continue;
        for (r = i + 1; r < k; r++) {
            double f = m[r * k + i] / m[i * k + i];
            for (j = i; j < k; j++) m[r * k + j] -= f * m[i * k + j];
            b[r] -= f * b[i];
        }
    }
    for (i = k - 1; i >= 0; i--) {
        double s = b[i];
        if (fabs(m[i * k + i]) < 1e-12) { x[i] = 0.0; continue; }
        for (j = i + 1; j < k; j++) s -= m[i * k + j] * x[j];
        x[i] = s / m[i * k + i];
    }
}

int mdprem(int *ierr, const char *datfile, const char *preffile, const char *outfn,
           const char *scratch1, const char *scratch2, const char *diafn,
           int *ns, int *np, int *nf, int *len, int *ipref, int *nrw, int *ityp, int *iflogic,
           double *svdout, const char *logfile, const char *clsid)
{
    int S = *ns, P = *np, F = *nf, R = (*ipref != 0) ? *nrw : 0;
    int i, j, k, r, K, nfields, rc = 0;
    char *line = NULL, **fields = NULL, msg[256];
    char (*objname)[16] = NULL, (*attname)[16] = NULL, (*rowname)[16] = NULL;
    double *X = NULL, *mean = NULL, *var = NULL, *B = NULL, *lam = NULL, *V = NULL, *U = NULL;
    double *sv = NULL, *G = NULL, *pref = NULL, *pvec = NULL, *ptot = NULL, *pvaf = NULL;
    double total, cum;
    FILE *in = NULL, *out = NULL;
    (void)scratch1; (void)scratch2; (void)len; (void)ityp; (void)iflogic; (void)clsid;

    sprintf(msg, "ns=%d np=%d nf=%d nrw=%d ipref=%d", S, P, F, *nrw, *ipref);
    mdp_log(logfile, msg);
    if (S < 2 || P < 1 || F < 1) { rc = 2; goto done; }

    line = malloc(MDP_LINE);
    fields = malloc(sizeof(char *) * (S + 2));
    objname = calloc(S, 16); attname = calloc(P, 16); rowname = calloc(R > 0 ? R : 1, 16);
    X = calloc((size_t)P * S, sizeof(double));
    mean = calloc(P, sizeof(double)); var = calloc(P, sizeof(double));
    B = calloc((size_t)S * S, sizeof(double)); lam = calloc(S, sizeof(double));
    V = calloc((size_t)S * S, sizeof(double)); U = calloc((size_t)P * S, sizeof(double));
    sv = calloc(S, sizeof(double)); G = calloc((size_t)S * F, sizeof(double));
    pref = calloc((size_t)(R > 0 ? R : 1) * S, sizeof(double));
    pvec = calloc((size_t)(R > 0 ? R : 1) * F, sizeof(double));
    ptot = calloc(R + 1, sizeof(double)); pvaf = calloc(R + 1, sizeof(double));

    /* ratings */
    in = fopen(datfile, "r");
    if (in == NULL) { rc = 1; goto done; }
    if (fgets(line, MDP_LINE, in) == NULL) { rc = 2; goto done; }
    nfields = mdp_split(line, fields, S + 1);
    for (j = 0; j < S; j++) mdp_label(objname[j], j + 1 < nfields ? fields[j + 1] : "", 14);
    for (i = 0; i < P; i++) {
        if (fgets(line, MDP_LINE, in) == NULL) { rc = 2; goto done; }
        nfields = mdp_split(line, fields, S + 1);
        mdp_label(attname[i], fields[0], 14);
        for (j = 0; j < S; j++) X[i * S + j] = mdp_num(j + 1 < nfields ? fields[j + 1] : NULL);
    }
    fclose(in); in = NULL;

    /* preferences */
    if (R > 0) {
        in = fopen(preffile, "r");
        if (in == NULL) { rc = 1; goto done; }
        for (r = 0; r < R; r++) {
            if (fgets(line, MDP_LINE, in) == NULL) { rc = 2; goto done; }
            nfields = mdp_split(line, fields, S + 1);
            mdp_label(rowname[r], fields[0], 14);
            for (j = 0; j < S; j++) pref[r * S + j] = mdp_num(j + 1 < nfields ? fields[j + 1] : NULL);
        }
        fclose(in); in = NULL;
    }

    /* centre each attribute over the objects */
    for (i = 0; i < P; i++) {
        double s = 0, ss = 0;
        for (j = 0; j < S; j++) s += X[i * S + j];
        mean[i] = s / S;
        for (j = 0; j < S; j++) { X[i * S + j] -= mean[i]; ss += X[i * S + j] * X[i * S + j]; }
        var[i] = ss / S;
    }

    /* SVD through the eigenvectors of Xc'Xc */
    for (j = 0; j < S; j++)
        for (k = 0; k < S; k++) {
            double s = 0;
            for (i = 0; i < P; i++) s += X[i * S + j] * X[i * S + k];
            B[j * S + k] = s;
        }
    mdp_jacobi(B, S, lam, V);
    K = P < S ? P : S;
    total = 0;
    for (k = 0; k < S; k++) { sv[k] = lam[k] > 0 ? sqrt(lam[k]) : 0.0; total += sv[k] * sv[k]; }
    if (total <= 0 || sv[0] <= 0) { rc = 2; goto done; }
    for (k = 0; k < S; k++) {
        /* U = Xc V / s; sign fixed so that each U column sums to a non-negative value */
        double su = 0;
        for (i = 0; i < P; i++) {
            double s = 0;
            for (j = 0; j < S; j++) s += X[i * S + j] * V[j * S + k];
            U[i * S + k] = sv[k] > 1e-12 ? s / sv[k] : 0.0;
            su += U[i * S + k];
        }
        if (su < 0) {
            for (i = 0; i < P; i++) U[i * S + k] = -U[i * S + k];
            for (j = 0; j < S; j++) V[j * S + k] = -V[j * S + k];
        }
    }
    for (k = 0; k < K && svdout != NULL; k++) svdout[k] = sv[k];
    for (j = 0; j < S; j++)
        for (k = 0; k < F; k++) G[j * F + k] = (k < S) ? V[j * S + k] * sv[k] / sv[0] : 0.0;

    /* metric vector model per preference row */
    for (r = 0; r < R; r++) {
        double m = 0, ss = 0, fit = 0, *A = calloc((size_t)F * F, sizeof(double));
        double *b = calloc(F, sizeof(double)), *beta = calloc(F, sizeof(double)), *pc = calloc(S, sizeof(double));
        for (j = 0; j < S; j++) m += pref[r * S + j];
        m /= S;
        for (j = 0; j < S; j++) { pc[j] = pref[r * S + j] - m; ss += pc[j] * pc[j]; }
        for (k = 0; k < F; k++) {
            int l;
            for (l = 0; l < F; l++) {
                double s = 0;
                for (j = 0; j < S; j++) s += G[j * F + k] * G[j * F + l];
                A[k * F + l] = s;
            }
            for (j = 0; j < S; j++) b[k] += G[j * F + k] * pc[j];
        }
        mdp_solve(A, b, beta, F);
        for (j = 0; j < S; j++) {
            double yhat = 0;
            for (k = 0; k < F; k++) yhat += G[j * F + k] * beta[k];
            fit += yhat * yhat;
        }
        ptot[r] = ss / S;
        pvaf[r] = ss > 0 ? fit / ss : 0.0;
        if (pvaf[r] > 1) pvaf[r] = 1;
        {
            double nb = 0;
            for (k = 0; k < F; k++) nb += beta[k] * beta[k];
            nb = sqrt(nb);
            for (k = 0; k < F; k++) pvec[r * F + k] = nb > 0 ? beta[k] / nb * sqrt(pvaf[r]) : 0.0;
        }
        free(A); free(b); free(beta); free(pc);
    }
    if (R > 0) {
        double sf = 0, sv2 = 0;
        for (r = 0; r < R; r++) { sf += sqrt(pvaf[r]); sv2 += pvaf[r]; }
        ptot[R] = sf / R;
        pvaf[R] = sv2 / R;
    }

    /* listing */
    out = fopen(outfn, "w");
    if (out == NULL) { rc = 3; goto done; }
    fprintf(out, " MDPREF coordinates (label, dimension 1 .. %d)\n", F);
    for (r = 0; r < R; r++) {
        fprintf(out, " %s", rowname[r]);
        for (k = 0; k < F; k++) fprintf(out, " %.7f", pvec[r * F + k]);
        fprintf(out, "\n");
    }
    for (j = 0; j < S + P; j++) {
        const double *c = NULL;
        double a[3] = {0, 0, 0};
        if (j < S) c = G + j * F;
        else for (k = 0; k < F && k < 3; k++) a[k] = (k < S) ? U[(j - S) * S + k] : 0.0;
        fprintf(out, " %-14.14s      ", j < S ? objname[j] : attname[j - S]);
        for (k = 0; k < F && k < 3; k++) fprintf(out, "%s%7.4f", k ? "    " : "", c ? c[k] : a[k]);
        fprintf(out, "\n");
    }
    fclose(out); out = NULL;

    /* diagnostics */
    out = fopen(diafn, "w");
    if (out == NULL) { rc = 3; goto done; }
    fprintf(out, " MDPREF: principal components of the attribute by object ratings\n");
    fprintf(out, " Objects: %d  Attributes: %d  Dimensions: %d\n", S, P, F);
    fprintf(out, " Preference rows: %d\n", R);
    fprintf(out, "\n");
    fprintf(out, " Proportion of variance explained by each dimension\n");
    fprintf(out, "\n");
    for (k = 0; k < (K > F ? K : F); k++) fprintf(out, " Dim%d", k + 1);
    fprintf(out, "\n");
    for (k = 0; k < (K > F ? K : F); k++) fprintf(out, " %.6f", k < S ? sv[k] * sv[k] / total : 0.0);
    fprintf(out, "\n\n Cumulative proportion of variance explained\n");
    cum = 0;
    for (k = 0; k < (K > F ? K : F); k++) { cum += k < S ? sv[k] * sv[k] / total : 0.0; fprintf(out, " %.6f", cum); }
    fprintf(out, "\n\n\n");
    fprintf(out, " Attribute/Object Mean Variance Explained\n");
    fprintf(out, " ----------------------------------------\n");
    for (i = 0; i < P; i++) {
        double all = 0, part = 0;
        for (k = 0; k < S; k++) {
            double t = U[i * S + k] * sv[k];
            all += t * t;
            if (k < F) part += t * t;
        }
        fprintf(out, " %s %.6f %.6f %.6f\n", attname[i], mean[i], var[i], all > 0 ? part / all : 0.0);
    }
    fprintf(out, "\n");
    if (R > 0) {
        fprintf(out, " Diagnostics for preference map (Metric vector model)\n");
        fprintf(out, "\n");
        fprintf(out, " Vector model fitted to each preference row in the space of the map\n");
        fprintf(out, "\n");
        fprintf(out, " Row TotalVariance ProportionExplained\n");
        fprintf(out, " -------------------------------------\n");
        for (r = 0; r < R; r++) fprintf(out, " %d %.6f %.6f\n", r + 1, ptot[r], pvaf[r]);
        fprintf(out, "\n Summary\n\n Average over all preference rows\n\n");
        fprintf(out, " Cases AverageFit AverageVAF\n");
        fprintf(out, " ---------------------------\n");
        fprintf(out, " %d %.6f %.6f\n", R, ptot[R], pvaf[R]);
        fprintf(out, " End of diagnostics\n");
    }
    fclose(out); out = NULL;
    mdp_log(logfile, "done");

done:
    if (in) fclose(in);
    if (out) fclose(out);
    if (rc) { sprintf(msg, "error %d", rc); mdp_log(logfile, msg); }
    free(line); free(fields); free(objname); free(attname); free(rowname);
    free(X); free(mean); free(var); free(B); free(lam); free(V); free(U); free(sv); free(G);
    free(pref); free(pvec); free(ptot); free(pvaf);
    *ierr = rc;
    return rc;
}
