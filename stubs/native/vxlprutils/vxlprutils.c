/* Stand-in for vxlprutils.dll (the runner's native utilities, Windows-only): the frame ring queues that
 * 016 TeltaTia keeps per camera (1: ALPR camera, 2: scene camera) and the Levenshtein distance. The queues are
 * shared by the video, OCR and command threads, so one lock guards them. */
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define MAX_QUEUES 8

typedef struct {
    int64_t ts;
    int w, h, len, type;
    uint8_t *data;
} item_t;

typedef struct {
    item_t *items;
    int size, next, count;
} queue_t;

static queue_t queues[MAX_QUEUES + 1];
static int max_len;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static queue_t *queue(int q_id) { return q_id >= 1 && q_id <= MAX_QUEUES ? &queues[q_id] : NULL; }

static void clear(queue_t *q)
{
    for (int i = 0; i < q->size; i++)
        free(q->items[i].data);
    free(q->items);
    memset(q, 0, sizeof *q);
}

/* (Re)creates queue q_id holding the last q_size frames: 1 when done, 0 for a bad size or id. */
int vtInitQueue(int q_size, int q_id)
{
    queue_t *q = queue(q_id);
    if (!q || q_size < 1)
        return 0;
    pthread_mutex_lock(&lock);
    clear(q);
    q->items = calloc(q_size, sizeof(item_t));
    q->size = q_size;
    pthread_mutex_unlock(&lock);
    return 1;
}

/* Copies a frame into the queue, over the oldest one when it is full. */
void vtEnqueue(int64_t ts, int w, int h, int len, int img_type, const uint8_t *data, int q_id)
{
    queue_t *q = queue(q_id);
    if (len < 0)
        return;
    pthread_mutex_lock(&lock);
    if (q && q->size) {
        item_t *it = &q->items[q->next];
        uint8_t *copy = realloc(it->data, len ? len : 1);
        if (copy) {
            memcpy(copy, data, len);
            *it = (item_t){ ts, w, h, len, img_type, copy };
            q->next = (q->next + 1) % q->size;
            if (q->count < q->size)
                q->count++;
            if (len > max_len)
                max_len = len;
        }
    }
    pthread_mutex_unlock(&lock);
}

/* A buffer size that holds any frame vtFindQueueItem returns: twice the largest frame queued so far, so that
 * frames queued between this call and the lookup still fit. */
int vtGetMaxSizeImageQueue(void)
{
    pthread_mutex_lock(&lock);
    int size = 2 * max_len;
    pthread_mutex_unlock(&lock);
    return size;
}

/* Copies out the frame nearest to ts, at most max_delta away (0: the same time stamp), or for ts 0 the newest
 * frame (a live view asks for it so): 1 when found, else 0. */
int vtFindQueueItem(int64_t ts, int64_t max_delta, int64_t *dst_ts, int *w, int *h, int *len, int *img_type,
                    uint8_t *dst, int q_id)
{
    queue_t *q = queue(q_id);
    int found = 0;
    pthread_mutex_lock(&lock);
    if (q) {
        item_t *best = NULL;
        int64_t best_delta = 0;
        for (int i = 0; i < q->count; i++) {
            int64_t delta = llabs(q->items[i].ts - ts);
            if (ts == 0 ? !best || q->items[i].ts > best->ts : delta <= max_delta && (!best || delta < best_delta)) {
                best = &q->items[i];
                best_delta = delta;
            }
        }
        if (best) {
            *dst_ts = best->ts;
            *w = best->w;
            *h = best->h;
            *len = best->len;
            *img_type = best->type;
            memcpy(dst, best->data, best->len);
            found = 1;
        }
    }
    pthread_mutex_unlock(&lock);
    return found;
}

/* Edits (insertions, deletions, substitutions) that turn s into t. */
int vtLevenshteinDistance(const char *s, const char *t)
{
    int n = strlen(s), m = strlen(t);
    int *row = malloc((m + 1) * sizeof(int));
    for (int j = 0; j <= m; j++)
        row[j] = j;
    for (int i = 1; i <= n; i++) {
        int diagonal = row[0];
        row[0] = i;
        for (int j = 1; j <= m; j++) {
            int above = row[j];
            int best = diagonal + (s[i - 1] != t[j - 1]);
            if (above + 1 < best)
                best = above + 1;
            if (row[j - 1] + 1 < best)
                best = row[j - 1] + 1;
            row[j] = best;
            diagonal = above;
        }
    }
    int distance = row[m];
    free(row);
    return distance;
}
