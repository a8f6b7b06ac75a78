/* Stands in for mnlwrapper.dll's latent_discrm, called by LatentClass.RunDiscriminant: linear
 * discriminant analysis of the discrimination data (discfile, as GrabDiscriminantData writes it)
 * against the latent classes gp (1-based, one per row). Writes the "$$$$$" classification section
 * to diafn (read by Cluster.GetClassifyDataFromList) and the printed diagnostics to fOut (read by
 * LatentClass.CreateDiscData). ret/errLevel get 0 or the error code of FortranErrorDat. prop (the
 * prior class shares) is not needed by the nearest-centroid rule the callers apply. */
#include <stdint.h>
#include "clust_lda.h"

int64_t latent_discrm(int64_t *ret, int64_t *errLevel, const char *discfile, const char *diafn,
                      const char *fOut, int64_t *nrows, int64_t *ncols, int64_t *nclust,
                      int64_t *significance, const char *classID, const char *logFile,
                      int32_t *gp, double *prop)
{
    cl_data d;
    cl_lda r;
    int i, code = 0, G = (int)*nclust, *g;
    FILE *f;
    (void)classID; (void)prop;

    if (!cl_read(discfile, &d)) { *ret = *errLevel = 11; return 11; }
    if (d.n != (int)*nrows || d.p != (int)*ncols) code = 17;
    g = calloc(d.n, sizeof(int));
    for (i = 0; i < d.n; i++) g[i] = gp[i];
    if (!code) code = cl_lda_run(d.x, d.n, d.p, g, G, &r);
    if (!code) {
        f = fopen(diafn, "w");
        if (f) {
            fprintf(f, " Classification data\n");
            cl_write_classify(f, &r, G, d.p);
            fclose(f);
        }
        f = fopen(fOut, "w");
        if (f) {
            cl_write_report(f, &r, g, d.n, G, d.p, (double)*significance);
            fclose(f);
        }
        cl_lda_free(&r);
    }
    f = fopen(logFile, "w");
    if (f) { fprintf(f, "latent_discrm: %d rows, %d variables, %d classes, code %d\n", d.n, d.p, G, code); fclose(f); }
    free(g);
    cl_free(&d);
    *ret = *errLevel = code;
    return code;
}
